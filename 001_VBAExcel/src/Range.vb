''' <summary>
''' Wraps one Excel range. Child wrappers it hands out are added to SafeReferences, so they are
''' released together with this range.
''' </summary>
Public Class Range
    Inherits ComObject

    ' The COM object
    Private myRange As Global.Excel.Range

    ' Keep a reference to the borders -> it is an object to discover and the underlying COM object is recreated
    ' each time the 'Borders' property is queried.
    Private myBorders As Borders

    ''' <summary>
    '''  Initializes a new instance of the <see cref="Range" /> class.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Range)
        MyBase.New(parent, RCW)
        myRange = CType(UnsafeReference, Global.Excel.Range)
    End Sub

    ''' <summary>
    ''' Range.AutoFit.
    ''' </summary>
    Public Function AutoFit() As Boolean
        Return CBool(myRange.AutoFit())
    End Function

    ''' <summary>
    ''' Range.Select.
    ''' </summary>
    Public Function [Select]() As Boolean
        Return CBool(myRange.Select())
    End Function

    ''' <summary>
    ''' Address property. Returns the A1 reference of the range.
    ''' </summary>
    Public ReadOnly Property Address() As String
        Get
            ' A1 style is forced, so the text never depends on the application's R1C1 setting.
            Return myRange.Address(ReferenceStyle:=Global.Excel.XlReferenceStyle.xlA1)
        End Get
    End Property

    ''' <summary>
    ''' Borders property.
    ''' </summary>
    Public ReadOnly Property Borders() As Borders
        Get
            ' Created once and cached, so repeated reads register a single Borders wrapper instead
            ' of one per call.
            If myBorders Is Nothing Then
                Dim obj As Object = myRange.Borders
                Dim newBorders As New Borders(Me, CType(obj, Global.Excel.Borders))
                SafeReferences.Add(newBorders)
                myBorders = newBorders
            End If
            Return myBorders
        End Get
    End Property

    ''' <summary>
    ''' Range.ColumnWidth.
    ''' </summary>
    Public Property ColumnWidth() As Object
        Get
            ' Object rather than Double because Excel returns Null when the cells have differing
            ' widths.
            Return myRange.ColumnWidth()
        End Get
        Set(ByVal value As Object)
            myRange.ColumnWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Range.EntireColumn.
    ''' </summary>
    Public ReadOnly Property EntireColumn() As Range
        Get
            ' Not cached: each read builds and registers another wrapper, which stays tracked
            ' until this range is released.
            Dim obj As Object = myRange.EntireColumn
            Dim rng As New Range(Me, CType(obj, Global.Excel.Range))
            SafeReferences.Add(rng)
            Return rng
        End Get
    End Property

    ''' <summary>
    ''' Range.EntireRow.
    ''' </summary>
    Public ReadOnly Property EntireRow() As Range
        Get
            Dim obj As Object = myRange.EntireRow()
            Dim rng As New Range(Me, CType(obj, Global.Excel.Range))
            SafeReferences.Add(rng)
            Return rng
        End Get
    End Property

    ''' <summary>
    ''' Range.Font.
    ''' </summary>
    Public ReadOnly Property Font() As Font
        Get
            ' Unlike Borders, every read adds a new Font wrapper, so reading it in a loop grows
            ' SafeReferences.
            Dim obj As Object = myRange.Font()
            Dim newFont As New Font(Me, CType(obj, Global.Excel.Font))
            SafeReferences.Add(newFont)
            Return newFont
        End Get
    End Property

    ''' <summary>
    ''' Range.FormulaR1C1.
    ''' </summary>
    Public Property FormulaR1C1() As String
        Get
            Return CStr(myRange.FormulaR1C1())
        End Get
        Set(ByVal value As String)
            myRange.FormulaR1C1 = value
        End Set
    End Property

    ''' <summary>
    ''' Range.Interior.
    ''' </summary>
    Public ReadOnly Property Interior() As Interior
        Get
            ' Interior is not cached either; each access registers a new wrapper.
            Dim obj As Object = myRange.Interior()
            Dim newInterior As New Interior(Me, CType(obj, Global.Excel.Interior))
            SafeReferences.Add(newInterior)
            Return newInterior
        End Get
    End Property

    ''' <summary>
    ''' Range.Range.
    ''' </summary>
    ''' <param name="cell1"></param>
    Default Public ReadOnly Property Item(ByVal cell1 As Object) As Range
        Get
            ' The address is relative to this range: "A1" on a range starting at C3 refers to C3.
            Dim obj As Object = myRange.Range(cell1)
            Dim rng As New Range(Me, CType(obj, Global.Excel.Range))
            SafeReferences.Add(rng)
            Return rng
        End Get
    End Property

    ''' <summary>
    ''' Range.Range.
    ''' </summary>
    ''' <param name="cell1"></param>
    ''' <param name="cell2"></param>
    Default Public ReadOnly Property Item(ByVal cell1 As Object, ByVal cell2 As Object) As Range
        Get
            Dim obj As Object = myRange.Range(cell1, cell2)
            Dim rng As New Range(Me, CType(obj, Global.Excel.Range))
            SafeReferences.Add(rng)
            Return rng
        End Get
    End Property

    ''' <summary>
    ''' Range.
    ''' </summary>
    Public ReadOnly Property HasFormula() As Object
        Get
            ' Object because Excel returns Null when only some of the cells hold formulas.
            Return myRange.HasFormula()
        End Get
    End Property

    ''' <summary>
    ''' Range.HorizontalAlignment.
    ''' </summary>
    Public Property HorizontalAlignment() As XlHAlign
        Get
            Return CType(myRange.HorizontalAlignment, XlHAlign)
        End Get
        Set(ByVal value As XlHAlign)
            myRange.HorizontalAlignment = value
        End Set
    End Property

    ''' <summary>
    ''' Range.NumberFormat.
    ''' </summary>
    Public Property NumberFormat() As String
        Get
            Return CStr(myRange.NumberFormat())
        End Get
        Set(ByVal value As String)
            myRange.NumberFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Range.Value.
    ''' </summary>
    Public Property Value() As Object
        Get
            Return myRange.Value()
        End Get
        Set(ByVal value As Object)
            myRange.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Range.Value2.
    ''' </summary>
    Public Property Value2() As Object
        Get
            ' Value2 skips Date and Currency conversion, so a date comes back as its serial
            ' number.
            Return myRange.Value2()
        End Get
        Set(ByVal value As Object)
            myRange.Value2 = value
        End Set
    End Property

End Class
