' Wraps an Excel borders collection; its color, style, weight and value settings go straight to
' the interop collection, and Option Strict Off allows the implicit conversions those typed
' properties need.
Option Strict Off

Imports Excel

Public Class Borders
    Inherits ComObject

    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Borders)
        MyBase.New(parent, RCW)
        mBorders = DirectCast(UnsafeReference, Global.Excel.Borders)
    End Sub

    Public Property ColorIndex() As Object
        Get
            Return mBorders.ColorIndex
        End Get
        Set(ByVal Value As Object)
            mBorders.ColorIndex = Value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mBorders.Count
        End Get
    End Property

    ''' <summary>
    ''' Each read wraps the interop item in a new Border whose parent is this collection and
    ''' registers it, so disposing the collection disposes every border handed out; two reads of the
    ''' same index give two separate wrappers.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal index As XlBordersIndex) As Border
        Get
            Dim tmp As Object = mBorders.Item(index)
            Dim newBorder As Border = New Border(Me, CType(tmp, Global.Excel.Border))
            SafeReferences.Add(newBorder)
            Return newBorder
        End Get
    End Property

    Public Property LineStyle() As XlLineStyle
        Get
            Return mBorders.LineStyle
        End Get
        Set(ByVal Value As XlLineStyle)
            mBorders.LineStyle = Value
        End Set
    End Property

    Public Property Weight() As XlBorderWeight
        Get
            Return mBorders.Weight
        End Get
        Set(ByVal Value As XlBorderWeight)
            mBorders.Weight = Value
        End Set
    End Property

    Public Property Value() As XlLineStyle
        Get
            Return mBorders.Value
        End Get
        Set(ByVal Value As XlLineStyle)
            mBorders.Value = Value
        End Set
    End Property

    Private mBorders As Global.Excel.Borders
End Class
