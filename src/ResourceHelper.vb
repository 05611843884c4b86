' Looks up localized strings in the application's resources for the current thread's culture and
' fills in placeholders. A key is either given whole or built from a prefix plus a suffix chosen
' by ResourceType, and every lookup ends in formatMessage.
Imports System.Resources
Imports System.Threading

Public Class ResourceHelper
    Private Shared mResourceManager As ResourceManager

    ''' <summary>
    ''' Indexed by ResourceType values, so the array order must match the enum: title 0, message 1,
    ''' question 2.
    ''' </summary>
    Private Shared ResourceTypeName() As String = {"_title", "_message", "_question"}

    Public Shared Function getMessage(ByVal uMessageKeySuffixType As ResourceType, ByVal uMessageKeyPrefix As String, Optional ByVal uMessageParams() As String = Nothing) As String
        ' For example, ResourceType.question with prefix "delete" looks up the key
        ' "delete_question".
        Return getMessage(uMessageKeyPrefix + ResourceTypeName(uMessageKeySuffixType), uMessageParams)
    End Function

    Public Shared Function getMessage(ByVal uMessageKey As String, Optional ByVal uMessageParams() As String = Nothing) As String
        mResourceManager = My.Resources.BradalinResource.ResourceManager

        Return formatMessage(mResourceManager.GetString(uMessageKey, Thread.CurrentThread.CurrentCulture), uMessageParams)
    End Function

    ''' <summary>
    ''' A missing or empty message gives an empty string, and with no parameters the message comes
    ''' back unchanged. Otherwise String.Format replaces the placeholders {0}, {1} and so on in
    ''' order.
    ''' </summary>
    Public Shared Function formatMessage(ByVal uMessage As String, ByVal ParamArray uMessageParams() As String) As String
        If uMessage Is Nothing Then
            Return ""
        ElseIf uMessage = "" Then
            Return ""
        ElseIf uMessageParams Is Nothing Then
            Return uMessage
        ElseIf uMessageParams.Length = 0 Then
            Return uMessage
        Else
            Return String.Format(uMessage, uMessageParams)
        End If
    End Function

    Public Enum ResourceType As Integer
        title = 0
        message = 1
        question = 2
    End Enum
End Class
