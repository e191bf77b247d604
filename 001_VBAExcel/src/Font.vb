' Wraps an Excel font and exposes its character formatting as read/write properties that pass each
' value straight to the interop font object. Option Strict Off allows the implicit conversions
' between the interop members and the typed Boolean, Integer, String, Double and enum properties.
Option Strict Off

Imports Excel

Public Class Font
    Inherits ComObject

    ''' <summary>
    ''' The base constructor records the parent and the interop reference; the typed field is then
    ''' taken from UnsafeReference, so later property calls skip the cast.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Font)
        MyBase.New(parent, RCW)
        mFont = DirectCast(UnsafeReference, Global.Excel.Font)
    End Sub

    Public Property Bold() As Boolean
        Get
            Return mFont.Bold
        End Get
        Set(ByVal Value As Boolean)
            mFont.Bold = Value
        End Set
    End Property

    Public Property ColorIndex() As Integer
        Get
            Return mFont.ColorIndex
        End Get
        Set(ByVal Value As Integer)
            mFont.ColorIndex = Value
        End Set
    End Property

    Public Property FontStyle() As String
        Get
            Return mFont.FontStyle
        End Get
        Set(ByVal Value As String)
            mFont.FontStyle = Value
        End Set
    End Property

    Public Property Italic() As Boolean
        Get
            Return mFont.Italic
        End Get
        Set(ByVal Value As Boolean)
            mFont.Italic = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mFont.Name
        End Get
        Set(ByVal Value As String)
            mFont.Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Size is in points and is a Double, so fractional sizes such as 10.5 pass through unchanged.
    ''' </summary>
    Public Property Size() As Double
        Get
            Return mFont.Size
        End Get
        Set(ByVal Value As Double)
            mFont.Size = Value
        End Set
    End Property

    Public Property Strikethrough() As Boolean
        Get
            Return mFont.Strikethrough
        End Get
        Set(ByVal Value As Boolean)
            mFont.Strikethrough = Value
        End Set
    End Property

    Public Property Subscript() As Boolean
        Get
            Return mFont.Subscript
        End Get
        Set(ByVal Value As Boolean)
            mFont.Subscript = Value
        End Set
    End Property

    Public Property Superscript() As Boolean
        Get
            Return mFont.Superscript
        End Get
        Set(ByVal Value As Boolean)
            mFont.Superscript = Value
        End Set
    End Property

    ''' <summary>
    ''' Underline is typed as XlUnderlineStyle, so callers pass Excel's underline constants rather
    ''' than a Boolean.
    ''' </summary>
    Public Property Underline() As XlUnderlineStyle
        Get
            Return mFont.Underline
        End Get
        Set(ByVal Value As XlUnderlineStyle)
            mFont.Underline = Value
        End Set
    End Property

    Private mFont As Global.Excel.Font
End Class
