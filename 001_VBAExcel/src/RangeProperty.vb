''' <summary>
''' Underlying type of _Worksheet.Range property.
''' </summary>
Public Class RangeProperty
    Implements IRange

    ''' <summary>
    ''' Ranges handed out here are parented to and registered on this Worksheet, so their lifetime
    ''' follows the sheet, not this object.
    ''' </summary>
    Private myParent As Worksheet
    Private myWorksheet As Global.Excel.Worksheet

    ' <Debug info>
    Private myStringIdentifier As String
    ' </Debug info>

    Friend Sub New(ByVal parent As Worksheet, ByVal RCW As Global.Excel.Worksheet)
        myParent = parent
        myWorksheet = RCW
    End Sub

    ''' <summary>
    ''' The lookup is relative to the whole sheet. Each read creates a new registered Range and
    ''' nothing is cached.
    ''' </summary>
    Public ReadOnly Property Item(ByVal cell1 As Object) As Range Implements IRange.Item
        Get
            Dim obj As Object = myWorksheet.Range(cell1)
            Dim newRange As New Range(myParent, CType(obj, Global.Excel.Range))
            myParent.SafeReferences.Add(newRange)
            Return newRange
        End Get
    End Property

    Public ReadOnly Property Item(ByVal cell1 As Object, ByVal cell2 As Object) As Range Implements IRange.Item
        Get
            Dim obj As Object = myWorksheet.Range(cell1, cell2)
            Dim newRange As New Range(myParent, CType(obj, Global.Excel.Range))
            myParent.SafeReferences.Add(newRange)
            Return newRange
        End Get
    End Property


    ' <Debug info>
    ''' <summary>
    ''' This gives a meaningful name to the current class instance.
    ''' </summary>
    ''' <param name="key"></param>
    <Conditional("Debug")> _
    Protected Sub InitializeTraceInfo(ByVal key As Object)
        ' The name is fixed by the first key only and later calls keep it. This runs only when the
        ' Debug symbol is defined.
        If (myStringIdentifier Is Nothing) Then
            ' A hash of 123 formats as "[00000123] " followed by the type name. A negative hash
            ' keeps its minus sign.
            myStringIdentifier = "[" & key.GetHashCode().ToString("00000000") & "] " & Me.GetType.ToString
        End If
    End Sub

    ''' <summary>
    ''' Write detailed information in the debug console.
    ''' </summary>
    ''' <param name="info"></param>
    <Conditional("Debug")> _
    Protected Sub WriteTraceInfo(ByVal info As String)
    End Sub
    ' </Debug info>
End Class
