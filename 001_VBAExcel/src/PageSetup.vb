' Wraps a sheet's print layout settings, such as headers, footers, margins, scaling, orientation
' and print ranges. Each property reads or writes the matching member of the interop page setup
' object with no caching, so every access is a separate call into Excel. Option Strict Off lets
' values convert implicitly between the interop members and the typed properties.
Option Strict Off

Imports Excel

Public Class PageSetup
    Inherits ComObject

    ''' <summary>
    ''' The typed field is taken from UnsafeReference after the base constructor stores the interop
    ''' reference, so property calls avoid repeated casts.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.PageSetup)
        MyBase.New(parent, RCW)
        myPageSetup = DirectCast(UnsafeReference, Global.Excel.PageSetup)
    End Sub

    ''' <summary>
    ''' Header and footer text goes to Excel unchanged, so Excel interprets any formatting codes in
    ''' the string.
    ''' </summary>
    Public Property CenterFooter() As String
        Get
            Return myPageSetup.CenterFooter
        End Get
        Set(ByVal Value As String)
            myPageSetup.CenterFooter = Value
        End Set
    End Property

    Public Property CenterHeader() As String
        Get
            Return myPageSetup.CenterHeader
        End Get
        Set(ByVal Value As String)
            myPageSetup.CenterHeader = Value
        End Set
    End Property

    Public Property LeftFooter() As String
        Get
            Return myPageSetup.LeftFooter
        End Get
        Set(ByVal Value As String)
            myPageSetup.LeftFooter = Value
        End Set
    End Property

    Public Property LeftHeader() As String
        Get
            Return myPageSetup.LeftHeader
        End Get
        Set(ByVal Value As String)
            myPageSetup.LeftHeader = Value
        End Set
    End Property

	''' <summary>
	''' Margins are Doubles in points; Application.InchesToPoints converts inch figures, so 0.75
	''' inches gives 54 points.
	''' </summary>
	Public Property BottomMargin() As Double
		Get
			Return myPageSetup.BottomMargin
		End Get
		Set(ByVal Value As Double)
			myPageSetup.BottomMargin = Value
		End Set
	End Property

	Public Property CenterHorizontally() As Boolean
		Get
			Return myPageSetup.CenterHorizontally
		End Get
		Set(ByVal Value As Boolean)
			myPageSetup.CenterHorizontally = Value
		End Set
	End Property

	Public Property CenterVertically() As Boolean
		Get
			Return myPageSetup.CenterVertically
		End Get
		Set(ByVal Value As Boolean)
			myPageSetup.CenterVertically = Value
		End Set
	End Property

	''' <summary>
	''' The fit-to-pages properties are Object so they can carry either a page count or False, which
	''' Excel uses to leave that dimension unconstrained.
	''' </summary>
	Public Property FitToPagesTall() As Object
		Get
			Return myPageSetup.FitToPagesTall
		End Get
		Set(ByVal Value As Object)
			myPageSetup.FitToPagesTall = Value
		End Set
	End Property

	Public Property FitToPagesWide() As Object
		Get
			Return myPageSetup.FitToPagesWide
		End Get
		Set(ByVal Value As Object)
			myPageSetup.FitToPagesWide = Value
		End Set
	End Property

	Public Property FooterMargin() As Double
		Get
			Return myPageSetup.FooterMargin
		End Get
		Set(ByVal Value As Double)
			myPageSetup.FooterMargin = Value
		End Set
	End Property

	Public Property HeaderMargin() As Double
		Get
			Return myPageSetup.HeaderMargin
		End Get
		Set(ByVal Value As Double)
			myPageSetup.HeaderMargin = Value
		End Set
	End Property

	Public Property LeftMargin() As Double
		Get
			Return myPageSetup.LeftMargin
		End Get
		Set(ByVal Value As Double)
			myPageSetup.LeftMargin = Value
		End Set
	End Property

	''' <summary>
	''' Orientation takes the XlPageOrientation constants for portrait or landscape.
	''' </summary>
	Public Property Orientation() As XlPageOrientation
		Get
			Return myPageSetup.Orientation
		End Get
		Set(ByVal Value As XlPageOrientation)
			myPageSetup.Orientation = Value
		End Set
	End Property

	''' <summary>
	''' The print area and print title properties take range references as strings, such as $1:$1
	''' for a repeated first row.
	''' </summary>
	Public Property PrintArea() As String
		Get
			Return myPageSetup.PrintArea
		End Get
		Set(ByVal Value As String)
			myPageSetup.PrintArea = Value
		End Set
	End Property

	Public Property PrintGridlines() As Boolean
		Get
			Return myPageSetup.PrintGridlines
		End Get
		Set(ByVal Value As Boolean)
			myPageSetup.PrintGridlines = Value
		End Set
	End Property

	Public Property PrintHeadings() As Boolean
		Get
			Return myPageSetup.PrintHeadings
		End Get
		Set(ByVal Value As Boolean)
			myPageSetup.PrintHeadings = Value
		End Set
	End Property

	Public Property PrintTitleColumns() As String
		Get
			Return myPageSetup.PrintTitleColumns
		End Get
		Set(ByVal Value As String)
			myPageSetup.PrintTitleColumns = Value
		End Set
	End Property

	Public Property PrintTitleRows() As String
		Get
			Return myPageSetup.PrintTitleRows
		End Get
		Set(ByVal Value As String)
			myPageSetup.PrintTitleRows = Value
		End Set
	End Property

	Public Property RightFooter() As String
		Get
			Return myPageSetup.RightFooter
		End Get
		Set(ByVal Value As String)
            myPageSetup.RightFooter = Value
        End Set
    End Property

    Public Property RightHeader() As String
        Get
            Return myPageSetup.RightHeader
        End Get
        Set(ByVal Value As String)
            myPageSetup.RightHeader = Value
        End Set
    End Property

	Public Property RightMargin() As Double
		Get
			Return myPageSetup.RightMargin
		End Get
		Set(ByVal Value As Double)
			myPageSetup.RightMargin = Value
		End Set
	End Property

	Public Property TopMargin() As Double
		Get
			Return myPageSetup.TopMargin
		End Get
		Set(ByVal Value As Double)
			myPageSetup.TopMargin = Value
		End Set
	End Property

	''' <summary>
	''' Zoom is Object because Excel accepts either a percentage or False; the fit-to-pages settings
	''' take effect only when Zoom is False.
	''' </summary>
	Public Property Zoom() As Object
		Get
			Return myPageSetup.Zoom
		End Get
		Set(ByVal Value As Object)
			myPageSetup.Zoom = Value
		End Set
	End Property

    Private myPageSetup As Global.Excel.PageSetup
End Class
