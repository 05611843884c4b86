' Holds per-instance program settings: folder locations worked out from where the executing
' assembly lives, the five update-schedule identifiers with their localized display texts, and a
' timer interval that can be changed at runtime. The constructor fills every field. The data and
' update folders are built from getProgramDir, so programDirectory must be set before them.
Option Explicit On

Namespace utility
    Public Class ApplicationSettings

        ''' <summary>
        ''' Keys are the UPDATETYPE* constants, which are the values that get stored. Values are the
        ''' localized texts shown in the combobox.
        ''' </summary>
        Private mUpdateTypeTexts As Dictionary(Of String, String)

        Public Const UPDATETYPEDAILY As String = "daily"
        Public Const UPDATETYPEWEEKLY As String = "weekly"
        Public Const UPDATETYPEAPPLICATIONSTART As String = "application-start"
        Public Const UPDATETYPEAPPLICATIONEXIT As String = "application-exit"
        Public Const UPDATETYPEMANUAL As String = "manual"


        ''' <summary>
        ''' Per-instance default; only setTimerInterval changes it. Each new ApplicationSettings
        ''' starts again from this value.
        ''' </summary>
        Private TIMERINTERVAL As Long = 600000
        Protected Friend programDirectory As String
        Protected Friend dataDirectory As String = ""
        Protected Friend updateDirectory As String = ""


        Protected Friend Sub New()
            ' -- get locations
            programDirectory = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            dataDirectory = System.IO.Path.GetFullPath(System.IO.Path.Combine(getProgramDir, "data"))
            updateDirectory = System.IO.Path.GetFullPath(System.IO.Path.Combine(getProgramDir, "update"))


            ' -- set combobox for update type
            mUpdateTypeTexts = New Dictionary(Of String, String)
            ' Dictionary.Add throws ArgumentException on a duplicate key, so the five constants
            ' must stay distinct. The stored constant is the key, and the resource text is only
            ' what gets displayed.
            mUpdateTypeTexts.Add(UPDATETYPEDAILY, My.Resources.BradalinResource.updateType_daily)
            mUpdateTypeTexts.Add(UPDATETYPEWEEKLY, My.Resources.BradalinResource.updateType_weekly)
            mUpdateTypeTexts.Add(UPDATETYPEAPPLICATIONSTART, My.Resources.BradalinResource.updateType_applicationStart)
            mUpdateTypeTexts.Add(UPDATETYPEAPPLICATIONEXIT, My.Resources.BradalinResource.updateType_applicationExit)
            mUpdateTypeTexts.Add(UPDATETYPEMANUAL, My.Resources.BradalinResource.updateType_manual)
        End Sub

        ''' <summary>
        ''' No As clause, so the declared return type is Object. The caller gets the field itself,
        ''' not a copy, so adding or removing entries through it changes the texts for this
        ''' instance.
        ''' </summary>
        Public Function getUpdateTypes()
            Return mUpdateTypeTexts
        End Function

        ''' <summary>
        ''' Like the other getUpdateType functions, this is declared without a type and so returns
        ''' Object holding the constant string.
        ''' </summary>
        Public Function getUpdateTypeDaily()
            Return UPDATETYPEDAILY
        End Function

        Public Function getUpdateTypeWeekly()
            Return UPDATETYPEWEEKLY
        End Function

        Public Function getUpdateTypeApplicationStart()
            Return UPDATETYPEAPPLICATIONSTART
        End Function

        Public Function getUpdateTypeApplicationExit()
            Return UPDATETYPEAPPLICATIONEXIT
        End Function

        Public Function getUpdateTypeManual()
            Return UPDATETYPEMANUAL
        End Function

        Public Function getTimerInterval() As Long
            Return TIMERINTERVAL
        End Function

        Public Sub setTimerInterval(ByVal uTimerInterval As Long)
            TIMERINTERVAL = uTimerInterval
        End Sub


        ''' <summary>
        ''' Lower-cased so that comparisons against stored user names don't depend on how the name
        ''' is capitalized.
        ''' </summary>
        Protected Friend Function getUser() As String
            Return Windows.Forms.SystemInformation.UserName.ToLower
        End Function

        Public Function getProgramDir() As String
            Return programDirectory
        End Function

        Public Function getDataDir() As String
            Return dataDirectory
        End Function

        Public Function getUpdateDir() As String
            Return updateDirectory
        End Function

    End Class
End Namespace
