' Wraps the fill of an Excel range and passes its color index, pattern and pattern color index
' straight through to the interop interior object.
Option Strict Off

Imports Excel

Public Class Interior
    Inherits ComObject

    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Interior)
        MyBase.New(parent, RCW)
        mInterior = DirectCast(UnsafeReference, Global.Excel.Interior)
    End Sub

    Public Property ColorIndex() As Integer
        Get
            Return mInterior.ColorIndex
        End Get
        Set(ByVal Value As Integer)
            mInterior.ColorIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Pattern takes the XlPattern constants; PatternColorIndex sets the color of the pattern
    ''' lines, separately from the fill's ColorIndex.
    ''' </summary>
    Public Property Pattern() As XlPattern
        Get
            Return mInterior.Pattern
        End Get
        Set(ByVal Value As XlPattern)
            mInterior.Pattern = Value
        End Set
    End Property

    Public Property PatternColorIndex() As Integer
        Get
            Return mInterior.PatternColorIndex
        End Get
        Set(ByVal Value As Integer)
            mInterior.PatternColorIndex = Value
        End Set
    End Property

    Private mInterior As Global.Excel.Interior
End Class
