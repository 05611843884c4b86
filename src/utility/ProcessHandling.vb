' Reports whether a process with one of the shared list's names is running. It asks the system for
' processes under each name in turn and stops at the first name that has any.
Namespace utility
Public Class ProcessHandling
    Private Shared acrobatReaderProcessNames As ArrayList = New ArrayList()

    Public Shared Function checkAcrobatReaderProcessIsRunning()
        Dim isRunning As Boolean = False

        ' The names are added once, on the first check.
        If acrobatReaderProcessNames.Count = 0 Then
            acrobatReaderProcessNames.Add("AcroRd32")
            acrobatReaderProcessNames.Add("AcroRd64")
        End If

        For Each app In acrobatReaderProcessNames
            ' GetProcessesByName takes the name without the .exe extension and returns an empty
            ' array when no process matches.
            Dim runningApps As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName(app)
            Dim procEnumerator As System.Collections.IEnumerator = runningApps.GetEnumerator

            ' MoveNext succeeds only if the array holds at least one process, so the loop runs at
            ' most once and just records that a match exists.
            While procEnumerator.MoveNext()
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
