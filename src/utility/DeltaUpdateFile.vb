' Tracks one file of an update: its source and target names, its type, its processing status, an
' error flag with a reason, and whether it is to be copied. A new instance starts at
' FileStatus.INITIAL with no error, and copying is on unless the caller passes False. Callers move
' the file through its statuses with setStatus, record failures with setError and clear them with
' resetError.
Namespace utility
Public Class DeltaUpdateFile
    Private _sourceFile As String
    Private _targetFile As String
    Private _fileType As String
    Private _error As Boolean
    Private _errorInfo As String
    Private _fileStatus As FileStatus
    Private _copy As Boolean

    Sub New(ByVal uSourceFile As String, ByVal uTargetFile As String, ByVal uFileType As String, Optional ByVal uCopy As Boolean = True)
        _sourceFile = uSourceFile
        _targetFile = uTargetFile
        _fileType = uFileType
        _error = False
        _errorInfo = ""
        _fileStatus = FileStatus.INITIAL
        _copy = uCopy
    End Sub

    Public Sub setStatus(ByVal uFileStatus As FileStatus)
        _fileStatus = uFileStatus
    End Sub

    Public Function getStatus() As FileStatus
        Return _fileStatus
    End Function

    Public Function getSourceFileName() As String
        Return _sourceFile
    End Function

    Public Function getTargetFileName() As String
        Return _targetFile
    End Function

    Public Sub resetError()
        _error = False
        _errorInfo = ""
    End Sub

    ''' <summary>
    ''' Sets the flag and the reason together; the reason is kept as given even when the flag is
    ''' False.
    ''' </summary>
    Public Sub setError(ByVal uError As Boolean, ByVal uReason As String)
        _error = uError : _errorInfo = uReason
    End Sub

    Public Function hasError() As Boolean
        Return _error
    End Function

    Public Function isToBeCopied() As Boolean
        Return _copy
    End Function
End Class
End Namespace
