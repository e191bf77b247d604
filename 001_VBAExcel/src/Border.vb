' Wraps one Excel border and passes its color index, line style and weight straight to the interop
' object; Option Strict Off lets those values convert implicitly between the interop members and
' the typed properties.
Option Strict Off

Imports Excel

Public Class Border
    Inherits ComObject

    ''' <summary>
    ''' The typed field is read back through UnsafeReference after the base constructor has stored
    ''' the interop reference.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Border)
        MyBase.New(parent, RCW)
        mBorder = DirectCast(UnsafeReference, Global.Excel.Border)
    End Sub

    Public Property ColorIndex() As Integer
        Get
            Return mBorder.ColorIndex
        End Get
        Set(ByVal Value As Integer)
            mBorder.ColorIndex = Value
        End Set
    End Property

    Public Property LineStyle() As XlLineStyle
        Get
            Return mBorder.LineStyle
        End Get
        Set(ByVal Value As XlLineStyle)
            mBorder.LineStyle = Value
        End Set
    End Property

    Public Property Weight() As XlBorderWeight
        Get
            Return mBorder.Weight
        End Get
        Set(ByVal Value As XlBorderWeight)
            mBorder.Weight = Value
        End Set
    End Property

    Private mBorder As Global.Excel.Border
End Class
