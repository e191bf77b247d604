''' <summary>
''' Represents the window of the underlying Excel application.
''' </summary>
Public Class Window
    Inherits ComObject

    ''' <summary>
    ''' Typed view of the wrapped COM window. It is cast from the base class's UnsafeReference, and
    ''' every property below reads or writes through it.
    ''' </summary>
    Private myWindow As Global.Excel.Window

    ''' <summary>
    '''  Initializes a new instance of the <see cref="Window" /> class.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Window)
        MyBase.New(parent, RCW)
        ' The cast comes after MyBase.New, because UnsafeReference is read only once the base
        ' constructor has received RCW.
        myWindow = CType(UnsafeReference, Global.Excel.Window)
    End Sub

    ''' <summary>
    ''' Window.Caption.
    ''' </summary>
    Public Property Caption() As String
        Get
            ' CStr turns Excel's caption value into a String for callers.
            Return CStr(myWindow.Caption())
        End Get
        Set(ByVal value As String)
            ' Each setter writes straight to the live COM window with no local copy, so a later
            ' get returns whatever Excel now holds.
            myWindow.Caption = value
        End Set
    End Property

    ''' <summary>
    ''' Window.DisplayFormulas.
    ''' </summary>
    Public Property DisplayFormulas() As Boolean
        Get
            ' The value is returned without an explicit conversion and relies on VB's implicit
            ' conversion to Boolean, unlike Caption and Zoom, which convert with CStr and CInt.
            Return myWindow.DisplayFormulas()
        End Get
        Set(ByVal value As Boolean)
            myWindow.DisplayFormulas = value
        End Set
    End Property

    ''' <summary>
    ''' Window.DisplayGridlines
    ''' </summary>
    Public Property DisplayGridlines() As Boolean
        Get
            Return myWindow.DisplayGridlines()
        End Get
        Set(ByVal value As Boolean)
            myWindow.DisplayGridlines = value
        End Set
    End Property

    ''' <summary>
    ''' Window.DisplayHeadings
    ''' </summary>
    Public Property DisplayHeadings() As Boolean
        Get
            Return myWindow.DisplayHeadings()
        End Get
        Set(ByVal value As Boolean)
            myWindow.DisplayHeadings = value
        End Set
    End Property

    ''' <summary>
    ''' Window.DisplayHorizontalScrollBar
    ''' </summary>
    Public Property DisplayHorizontalScrollBar() As Boolean
        Get
            Return myWindow.DisplayHorizontalScrollBar()
        End Get
        Set(ByVal value As Boolean)
            myWindow.DisplayHorizontalScrollBar = value
        End Set
    End Property

    ''' <summary>
    ''' Window.DisplayOutline.
    ''' </summary>
    Public Property DisplayOutline() As Boolean
        Get
            Return myWindow.DisplayOutline()
        End Get
        Set(ByVal value As Boolean)
            myWindow.DisplayOutline = value
        End Set
    End Property

    ''' <summary>
    ''' Window.DisplayVerticalScrollBar
    ''' </summary>
    Public Property DisplayVerticalScrollBar() As Boolean
        Get
            Return myWindow.DisplayVerticalScrollBar()
        End Get
        Set(ByVal value As Boolean)
            myWindow.DisplayVerticalScrollBar = value
        End Set
    End Property

    ''' <summary>
    ''' Window.DisplayWorkbookTabs
    ''' </summary>
    Public Property DisplayWorkbookTabs() As Boolean
        Get
            Return myWindow.DisplayWorkbookTabs()
        End Get
        Set(ByVal value As Boolean)
            myWindow.DisplayWorkbookTabs = value
        End Set
    End Property

    ''' <summary>
    ''' Window.DisplayZeros.
    ''' </summary>
    Public Property DisplayZeros() As Boolean
        Get
            Return myWindow.DisplayZeros()
        End Get
        Set(ByVal value As Boolean)
            myWindow.DisplayZeros = value
        End Set
    End Property

    ''' <summary>
    ''' Window.FreezePanes.
    ''' </summary>
    Public Property FreezePanes() As Boolean
        Get
            ' FreezePanes is read and written like the display flags, with nothing stored on this
            ' side.
            Return myWindow.FreezePanes()
        End Get
        Set(ByVal value As Boolean)
            myWindow.FreezePanes = value
        End Set
    End Property

    ''' <summary>
    ''' Window.Zoom.
    ''' </summary>
    Public Property Zoom() As Integer
        Get
            ' CInt rounds a fractional zoom to the nearest whole number, with ties going to the
            ' even number: 87.5 becomes 88 and 86.5 becomes 86.
            Return CInt(myWindow.Zoom())
        End Get
        Set(ByVal value As Integer)
            ' The Integer is handed to Excel as it is; any range limit on the zoom value is
            ' enforced by Excel, not here.
            myWindow.Zoom = value
        End Set
    End Property
End Class
