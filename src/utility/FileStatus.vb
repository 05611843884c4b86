' Names the states of a file rename: initial, renamed, and undone.
Imports System.Data.SQLite

Namespace utility
Public Enum FileStatus
	INITIAL = 0
	FILE_RENAMED = 1
	FILE_RENAME_UNDONE = 3
End Enum
End Namespace
