Namespace utility
Public Class ProcessHandling
    Private Shared acroReader As ArrayList = New ArrayList()

    ''' <summary>
    ''' Returns True once any AcroRd32 or AcroRd64 process exists. GetProcessesByName expects names
    ''' without ".exe".
    ''' </summary>
    Public Shared Function checkAcrobatReaderProcessIsRunning()
        Dim isRunning As Boolean = False

        ' The names are added once, on the first check.
        If acroReader.Count = 0 Then
            acroReader.Add("AcroRd32")
            acroReader.Add("AcroRd64")
        End If

        For Each app In acroReader
            Dim runningApps As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName(app)
            Dim procEnumerator As System.Collections.IEnumerator = runningApps.GetEnumerator

            ' Only existence matters, so the first match ends the search.
            While procEnumerator.MoveNext()
                Dim acrobat As System.Diagnostics.Process = procEnumerator.Current
                isRunning = True
                Exit While
            End While

            If isRunning Then
                Exit For
            End If
        Next

        Return isRunning
    End Function
End Class
End Namespace
