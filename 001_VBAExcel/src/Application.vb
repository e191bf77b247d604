' Wraps a running Excel application: the constructor starts its own Excel instance, and this
' wrapper is the root of the tree of wrappers. Window and workbook wrappers are added to
' SafeReferences, so disposing or quitting the application releases them first and then releases
' Excel itself.
Imports Excel

Public Class Application
	Inherits ComObject

	Public Sub New()
		MyBase.New(CType(New Global.Excel.ApplicationClass, Global.Excel.Application))
		myApplication = CType(UnsafeReference, Global.Excel.Application)
	End Sub

	Public Overloads Sub Dispose()
		Dispose(True)
	End Sub

	Public Overloads Function InchesToPoints(ByVal inches As Double) As Double
		Return myApplication.InchesToPoints(inches)
	End Function

	''' <summary>
	''' Hiding Excel first makes the base disposal treat it as a background instance, so it turns
	''' off save prompts and calls Quit.
	''' </summary>
	Public Sub Quit()
		If UnsafeReference IsNot Nothing Then
			myApplication.Visible = False
		End If
		Dispose(True)
	End Sub

	Public ReadOnly Property ActiveWindow() As Window
		Get
			Dim result As Global.Excel.Window = myApplication.ActiveWindow
			If result Is Nothing Then
				Return Nothing
			Else
				Dim wrapper As New Window(Me, result)
				SafeReferences.Add(wrapper)
				Return wrapper
			End If
		End Get
	End Property

	Public Overrides ReadOnly Property Application() As Application
		Get
			Return Me
		End Get
	End Property

	Public Property DisplayAlerts() As Boolean
		Get
			Return myApplication.DisplayAlerts
		End Get
		Set(ByVal value As Boolean)
			myApplication.DisplayAlerts = value
		End Set
	End Property

	Public ReadOnly Property Parent() As Application
		Get
			Return Me
		End Get
	End Property

	Public Property Visible() As Boolean
		Get
			Return myApplication.Visible
		End Get
		Set(ByVal value As Boolean)
			myApplication.Visible = value
		End Set
	End Property

	Public ReadOnly Property Workbooks() As Workbooks
		Get
			' Each read builds and registers a new wrapper, so the reference list grows by one for
			' every access until disposal.
			Dim tmp As Global.Excel.Workbooks = myApplication.Workbooks
			Dim coll As Workbooks = New Workbooks(Me, tmp)
			SafeReferences.Add(coll)
			Return coll
		End Get
	End Property

	Private myApplication As Global.Excel.Application
End Class
