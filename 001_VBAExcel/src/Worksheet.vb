''' <summary>
''' Wraps one Excel worksheet so callers can select it, rename it, change its visibility and reach
''' its cells, used range, page setup and ranges. Cells, UsedRange and PageSetup each build a fresh
''' wrapper on every read, with this sheet as parent, and register it in SafeReferences so the base
''' class can release it. The Range property instead returns the single RangeProperty made in the
''' constructor, and that object adds each range it creates to this sheet's SafeReferences.
''' </summary>
Public Class Worksheet
    Inherits ComObject

    ' The COM object.
    Private myWorksheet As Global.Excel.Worksheet

    ' The range property.
    Private myRangeProperty As RangeProperty

    ''' <summary>
    '''  Initializes a new instance of the <see cref="Worksheet" /> class.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Worksheet)
        MyBase.New(parent, RCW)
        myWorksheet = CType(UnsafeReference, Global.Excel.Worksheet)
        ' RangeProperty is built only after myWorksheet is set, since it needs the typed COM
        ' sheet; the same instance serves every Range call.
        myRangeProperty = New RangeProperty(Me, myWorksheet)
    End Sub

    ''' <summary>
    ''' Worksheet.Select.
    ''' </summary>
    Public Sub [Select]()
        ' Replace:=True makes this sheet replace the current selection rather than join it.
        myWorksheet.Select(Replace:=True)
    End Sub

    ''' <summary>
    ''' Worksheet.Select.
    ''' </summary>
    ''' <param name="replace"></param>
    Public Sub [Select](ByVal replace As Boolean)
        myWorksheet.Select(Replace:=replace)
    End Sub

    ''' <summary>
    ''' Worksheet.Cells.
    ''' </summary>
    Public ReadOnly Property Cells() As Range
        Get
            Dim obj As Global.Excel.Range = myWorksheet.Cells
            ' A new wrapper is made on each read, so two reads of Cells give two distinct Range
            ' objects.
            Dim newRange As New Range(Me, obj)
            SafeReferences.Add(newRange)
            Return newRange
        End Get
    End Property

    ''' <summary>
    ''' Worksheet.Index.
    ''' </summary>
    ReadOnly Property Index() As Integer
        Get
            Return myWorksheet.Index
        End Get
    End Property

    ''' <summary>
    ''' Worksheet.Name.
    ''' </summary>
    Public Property Name() As String
        Get
            Return myWorksheet.Name()
        End Get
        Set(ByVal value As String)
            myWorksheet.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Worksheet.PageSetup.
    ''' </summary>
    Public ReadOnly Property PageSetup() As PageSetup
        Get
            Dim obj As Global.Excel.PageSetup = myWorksheet.PageSetup
            Dim newPageSetup As New PageSetup(Me, obj)
            SafeReferences.Add(newPageSetup)
            Return newPageSetup
        End Get
    End Property

    ''' <summary>
    ''' Worksheet.Range.
    ''' </summary>
    Public ReadOnly Property Range() As IRange
        Get
            Return myRangeProperty
        End Get
    End Property

    ''' <summary>
    ''' Worksheet.UsedRange.
    ''' </summary>
    Public ReadOnly Property UsedRange() As Range
        Get
            Dim obj As Global.Excel.Range = myWorksheet.UsedRange
            Dim newRange As New Range(Me, obj)
            SafeReferences.Add(newRange)
            Return newRange
        End Get
    End Property

    ''' <summary>
    ''' Worksheet.Visible.
    ''' </summary>
    Public Property Visible() As XlSheetVisibility
        Get
            ' The cast copies the number unchanged, so each local XlSheetVisibility member must
            ' equal Excel's value for the same name, for example xlSheetVeryHidden = 2.
            Return CType(myWorksheet.Visible(), XlSheetVisibility)
        End Get
        Set(ByVal value As XlSheetVisibility)
            ' The setter casts back to Excel's own enum type before assigning.
            myWorksheet.Visible = CType(value, Global.Excel.XlSheetVisibility)
        End Set
    End Property

End Class
