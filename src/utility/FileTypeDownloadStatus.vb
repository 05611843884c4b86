' Counts the files of one type: the expected total and how many ended ok, skipped or failed. The
' three outcome counters start at zero, each increase call adds exactly one, and setFileCount can
' replace the total after construction.
Namespace utility
Public Class FileTypeDownloadStatus
    Private _fileType As String
    Private _fileCount As Integer
    Private _skipCount As Integer
    Private _okCount As Integer
    Private _failCount As Integer

    Public Sub New(ByVal uFileType As String, ByVal uFileCount As Integer)
        _fileType = uFileType : _fileCount = uFileCount
        _skipCount = 0 : _okCount = 0 : _failCount = 0
    End Sub

    ''' <summary>
    ''' Declared without a return type, so the stored string is returned as Object.
    ''' </summary>
    Public Function getFileType()
        Return _fileType
    End Function

    Public Sub increaseOk()
        _okCount += 1
    End Sub

    Public Sub increaseSkip()
        _skipCount += 1
    End Sub

    Public Sub increaseFail()
        _failCount += 1
    End Sub

    Public Sub setFileCount(ByVal uCount As Integer)
        _fileCount = uCount
    End Sub

    Public Function getOkCount() As Integer
        Return _okCount
    End Function

    Public Function getFailCount() As Integer
        Return _failCount
    End Function

    Public Function getSkipCount() As Integer
        Return _skipCount
    End Function

    Public Function getFileCount() As Integer
        Return _fileCount
    End Function
End Class
End Namespace
