' Base class for the application's message-bearing exceptions. Each constructor resets the message
' fields, stores any parameters, then calls init, which looks up text and title by the concrete
' class name. showMessage later adds any detail, logs the message, shows a message box and may
' exit the application.
Imports System.Windows.Forms
Imports dorsario.utility

Namespace exceptions
Public Class BaseException
    Inherits Exception

    Public Property ExceptionClass As String
    Public Property MessageParameterList() As String()
    Public Property MessageTitle() As String
    Public Property MessageText() As String
    Public Property MessageDetail() As String
    Public Property StackTraceMessage() As String

    Private Sub init()
        ' GetType returns the runtime subclass, so each derived exception finds its own message
        ' and title keys without overriding anything.
        ExceptionClass = Me.GetType.Name
        StackTraceMessage = Environment.StackTrace
        MessageText = ResourceHelper.getMessage(ResourceHelper.ResourceType.message, ExceptionClass, MessageParameterList)
        MessageTitle = ResourceHelper.getMessage(ResourceHelper.ResourceType.title, ExceptionClass, Nothing)
        ' Reads the inherited Exception.StackTrace, not StackTraceMessage. That property stays
        ' Nothing until the exception is thrown, so during construction the detail block is not
        ' added.
        If (StackTrace IsNot Nothing) Then
            MessageText += vbCrLf & vbCrLf & ResourceHelper.getMessage(ResourceHelper.ResourceType.message, "exception_errordetail", New String() {StackTrace})
        End If
    End Sub

    Sub New()
        MessageParameterList = Nothing
        MessageTitle = ""
        MessageText = Nothing
        MessageDetail = Nothing
        StackTraceMessage = Nothing
        init()
    End Sub

    Public Sub New(uMessageParameterList() As String)
        MessageParameterList = Nothing
        MessageTitle = ""
        MessageText = Nothing
        MessageDetail = Nothing
        StackTraceMessage = Nothing
        Me.MessageParameterList = uMessageParameterList
        init()
    End Sub

    Public Function showMessage(uMessageBoxStyle As MsgBoxStyle, uApplicationExit As Boolean) As MsgBoxResult
        ' A Nothing detail equals "" in Visual Basic and is skipped, and each call appends the
        ' detail again.
        If Me.MessageDetail <> "" Then
            MessageText += vbCrLf & vbCrLf & MessageDetail
        End If
        Util.writeToLog(Util.logMessageAction.EXCEPTION, MessageTitle & " -- " & MessageText)
        Dim result As MsgBoxResult = MsgBox(MessageText, uMessageBoxStyle, MessageTitle)
        If uApplicationExit Then
            Application.Exit()
        End If
        Return result
    End Function

End Class
End Namespace
