' Base enumerator whose subclasses report an element count and produce the element at the current
' position. The index starts at zero, and MoveNext advances it only while it is below Count. The
' first successful move therefore gives position 1, and enumeration covers positions 1 through
' Count.
Imports System.Runtime.InteropServices.Marshal

Public MustInherit Class ComObjectEnumerator
    Implements System.Collections.IEnumerator, IDisposable

    Protected Sub New(ByVal parent As ComObject, ByVal RCW As Object)
        myParentObject = parent
    End Sub

    Protected ReadOnly Property Index() As Integer
        Get
            Return myCurrentIndex
        End Get
    End Property

    Protected ReadOnly Property Parent() As ComObject
        Get
            Return myParentObject
        End Get
    End Property

    Protected MustOverride ReadOnly Property Count() As Integer

    Private ReadOnly Property Current() As Object Implements IEnumerator.Current
        Get
            Return GetCurrentElement()
        End Get
    End Property

    Protected MustOverride Function GetCurrentElement() As Object

    ''' <summary>
    ''' With Count 3, successive calls return True at index 1, 2 and 3, then return False and leave
    ''' the index at 3.
    ''' </summary>
    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        If Me.myCurrentIndex < Me.Count Then
            Me.myCurrentIndex += 1
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Setting the index back to zero puts the enumerator before the first element again.
    ''' </summary>
    Public Sub Reset() Implements IEnumerator.Reset
        Me.myCurrentIndex = 0
    End Sub

#Region "IDisposable"
    Private Sub IDisposable_Dispose() Implements IDisposable.Dispose
    End Sub
#End Region

#Region "Tracing"
    <Diagnostics.Conditional("Debug")> _
    Protected Sub InitializeTraceInfo(ByVal key As Object)
        If Me.myStringIdentifier Is Nothing Then
            myStringIdentifier = "[" & key.GetHashCode.ToString("00000000") & "] " & Me.GetType.ToString
        End If
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Protected Sub WriteTraceInfo(ByVal info As String)
    End Sub
#End Region

#Region "Data"
    Private myCurrentIndex As Integer = 0
    Private myParentObject As ComObject
    Private myStringIdentifier As String
#End Region

End Class
