Namespace appStart
''' <summary>
''' Application-wide choices made in dialogs and read again elsewhere. AutomatedDataUpdate holds
''' "NOW" or "ONEXIT" from the stale-data reminder, DatCustomerDataUpdate the customer data update
''' choice; Nothing means no choice was made.
''' </summary>
Public Class AppMgr
	Public Shared AutomatedDataUpdate As String = Nothing
	Public Shared DatCustomerDataUpdate As String = Nothing
End Class
End Namespace
