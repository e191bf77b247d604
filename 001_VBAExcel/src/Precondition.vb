' Provides debug-only argument checks. The three-argument overloads and IsComObject throw
' ArgumentNullException, DirectoryNotFoundException, FileNotFoundException or ArgumentException
' when an argument is null, a directory or file is missing, or an object is not a COM object. They
' use the caller's message when it is non-empty and a default constant otherwise, and set Source
' to a Type.Method( ) name taken from a stack frame. Every public check carries
' Conditional("Debug"), so calls to them are compiled only when that constant is defined.
Option Strict On

Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal

Friend Class Precondition
    Private Const ARGUMENT_IS_NULL As String = "Argument cannot be null."
    Private Const DIRECTORY_NOT_FOUND As String = "Directory could not be found."
    Private Const FILE_NOT_FOUND As String = "File could not be found."
    Private Const NOT_COM_OBJECT As String = "Object is not a COM object."

    ''' <summary>
    ''' frameIndex counts from the top of a new stack trace, where 0 is this method, 1 the check
    ''' that called it and 2 that check's caller. An index past the end yields no frame, so the
    ''' result is an empty string.
    ''' </summary>
    Private Shared Function GetCallingMethodName(ByVal frameIndex As Integer) As String

        Dim trace As System.Diagnostics.StackTrace = New Diagnostics.StackTrace
        Dim frame As System.Diagnostics.StackFrame = trace?.GetFrame(frameIndex)
        Dim method As MethodBase = frame?.GetMethod
        Dim result As String = String.Empty

        If (method IsNot Nothing) Then
            result = method.DeclaringType.Name & "." & method.Name & "( )"
        End If

        Return result
    End Function

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub ArgumentIsNotNull(ByVal arg As Object)
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub ArgumentIsNotNull(ByVal arg As Object, ByVal msg As String)
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub ArgumentIsNotNull(ByVal arg As Object, ByVal msg As String, ByVal frame As Integer)
        ' A message of Nothing or zero length falls back to the default text; the parameter name
        ' is passed as Nothing, so only the message describes the problem.
        If (arg Is Nothing) Then
            Dim exceptionMessage As String = ARGUMENT_IS_NULL
            If (msg IsNot Nothing) AndAlso (msg.Length > 0) Then
                exceptionMessage = msg
            End If
            Dim exceptionObject As ArgumentNullException = New ArgumentNullException(Nothing, exceptionMessage)
            exceptionObject.Source = GetCallingMethodName(frame)
            Throw exceptionObject
        End If
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub DirectoryExists(ByVal path As String)
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub DirectoryExists(ByVal path As String, ByVal msg As String)
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub DirectoryExists(ByVal path As String, ByVal msg As String, ByVal frame As Integer)
        If Not Directory.Exists(path) Then
            Dim exceptionMessage As String = DIRECTORY_NOT_FOUND
            If (msg IsNot Nothing) AndAlso (msg.Length > 0) Then
                exceptionMessage = msg
            End If
            Dim exceptionObject As DirectoryNotFoundException = New DirectoryNotFoundException(exceptionMessage)
            exceptionObject.Source = GetCallingMethodName(frame)
            Throw exceptionObject
        End If
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub FileExists(ByVal path As String)
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub FileExists(ByVal path As String, ByVal msg As String)
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub FileExists(ByVal path As String, ByVal msg As String, ByVal frame As String)
        If Not File.Exists(path) Then
            Dim exceptionMessage As String = FILE_NOT_FOUND
            If (msg IsNot Nothing) AndAlso (msg.Length > 0) Then
                exceptionMessage = msg
            End If
            Dim exceptionObject As FileNotFoundException = New FileNotFoundException(exceptionMessage)
            ' The frame number arrives as a string and is converted with CType, so a non-numeric
            ' string throws a cast exception before the FileNotFoundException is raised.
            exceptionObject.Source = GetCallingMethodName(CType(frame, Integer))
            Throw exceptionObject
        End If
    End Sub

    <Diagnostics.Conditional("Debug")> _
    Public Shared Sub IsComObject(ByVal obj As Object, ByVal msg As String)
        If Not System.Runtime.InteropServices.Marshal.IsComObject(obj) Then
            Dim exceptionMessage As String = NOT_COM_OBJECT
            If (msg IsNot Nothing) AndAlso (msg.Length > 0) Then
                exceptionMessage = msg
            End If
            Dim exceptionObject As ArgumentException = New ArgumentException(exceptionMessage)
            ' Counted from inside GetCallingMethodName, frame 0 is that method, 1 is IsComObject,
            ' 2 is its caller and 3 is that caller's caller.
            exceptionObject.Source = GetCallingMethodName(3)
            Throw exceptionObject
        End If
    End Sub
End Class
