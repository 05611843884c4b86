' Holds build identification constants; the build date and time are empty strings.
Imports System.Reflection

Module ProgramInformation

    Public Const VersionControlRevision As String = "125894M"
    Public Const ClientBuildDate As String = ""
    Public Const ClientBuildTime As String = ""

End Module
