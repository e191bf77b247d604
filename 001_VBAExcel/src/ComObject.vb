''' <summary>
''' Base for every wrapper around an Excel interop object: it holds the raw runtime callable
''' wrapper, the wrapper that created it, and a list of the child wrappers it has handed out.
''' Ownership forms a tree rooted at the application, whose constructor makes the object its own
''' parent; Application walks up the parent chain, so the root has to override it to stop. Disposal
''' detaches the raw reference and the child list under a lock, disposes the children newest first,
''' then releases the interop reference, quitting a hidden Excel instance before the release.
''' </summary>
Public MustInherit Class ComObject
    Implements IDisposable

    Protected Sub New(ByVal RCW As Global.Excel.Application)
        myParentObject = Me  'base case: root application
        myUnsafeReference = RCW
        mySafeReferences = New List(Of ComObject)
    End Sub

    Protected Sub New(ByVal parent As ComObject, ByVal RCW As Object)
        myParentObject = parent
        myUnsafeReference = RCW
        mySafeReferences = New List(Of ComObject)
    End Sub

    Public Overridable ReadOnly Property Application() As Application
        Get
            Return myParentObject.Application
        End Get
    End Property

    Public ReadOnly Property Parent() As Object
        Get
            Return myParentObject
        End Get
    End Property

    Friend ReadOnly Property SafeReferences() As List(Of ComObject)
        Get
            If mySafeReferences Is Nothing Then
                Throw New ObjectDisposedException(Me.GetType.ToString)
            Else
                Return mySafeReferences
            End If
        End Get
    End Property

    Friend ReadOnly Property UnsafeReference() As Object
        Get
            If myUnsafeReference Is Nothing Then
                Throw New ObjectDisposedException(Me.GetType.ToString)
            Else
                Return myUnsafeReference
            End If
        End Get
    End Property

#Region "IDisposable"
    ''' <summary>
    ''' The fields are swapped out inside the lock, so only the first caller goes on; a repeated or
    ''' concurrent call finds the reference already Nothing and does nothing. The release work then
    ''' runs outside the lock.
    ''' </summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        Dim UnsafeObject As Object = Nothing
        Dim SafeReferences As List(Of ComObject) = Nothing

        SyncLock Me
            If myUnsafeReference IsNot Nothing Then
                UnsafeObject = myUnsafeReference
                SafeReferences = mySafeReferences

                myUnsafeReference = Nothing
                mySafeReferences = Nothing
            End If
        End SyncLock

        If UnsafeObject IsNot Nothing Then
            Me.DisposeOfSafeReferences(SafeReferences)
            Me.DisposeOfUnsafeReference(UnsafeObject)
        End If
    End Sub

    Private Sub IDispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' Returns the number of children it disposed, counted before the list is cleared.
    ''' </summary>
    Private Function DisposeOfSafeReferences(ByVal references As List(Of ComObject)) As Integer

        Dim count As Integer = references.Count

        If references.Count > 0 Then
            Dim index As Integer
            Dim reference As IDisposable
            ' Walking backward disposes the newest wrappers first; with three children, indexes 2,
            ' 1 and 0 are disposed in that order.
            For index = references.Count - 1 To 0 Step -1
                reference = references.Item(index)
                reference.Dispose()
            Next index
            references.Clear()
        End If

        Return count
    End Function

    Private Function DisposeOfUnsafeReference(ByVal reference As Object) As Integer
        Dim application As Global.Excel.Application = TryCast(reference, Global.Excel.Application)
        If application IsNot Nothing Then

            'if Excel was started in the background (Visible=False)
            'then we need to take care of it ourself; otherwise, the 
            'server will continue running in the background and
            'cause problems later. Also, by making DisplayAlerts=False
            'we can suppress the prompt to save any modified documents.

            Try
                If Not application.Visible Then
                    application.DisplayAlerts = False
                    application.Quit()
                    application.DisplayAlerts = True
                End If
            Catch
                'eat any exceptions
            End Try
        End If

        ' Returns the RCW reference count that remains after this release; an object that is no
        ' COM object has no RCW to release.
        If Not System.Runtime.InteropServices.Marshal.IsComObject(reference) Then Return 0
        Return System.Runtime.InteropServices.Marshal.ReleaseComObject(reference)
    End Function
#End Region

#Region "Tracing"
    ''' <summary>
    ''' Builds a label such as [00001234] followed by the type name, from the key's hash code padded
    ''' to eight digits; calls to it compile only when the Debug constant is defined.
    ''' </summary>
    <Diagnostics.Conditional("Debug")> _
    Protected Sub InitializeTraceInfo(ByVal key As Object)
        If Me.myStringIdentifier Is Nothing Then _
            Me.myStringIdentifier = "[" & key.GetHashCode.ToString("00000000") & "] " & Me.GetType.ToString
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Protected Sub WriteTraceInfo(ByVal info As String)
    End Sub
#End Region

#Region "Data"
    Private myUnsafeReference As Object
    Private mySafeReferences As List(Of ComObject)
    Private myParentObject As ComObject
    Private myStringIdentifier As String
#End Region

End Class
