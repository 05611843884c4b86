' Stands in for the query classes of the .NET Framework's System.Management (WMI): WQL text is kept
' as given and read by ManagementObjectSearcher.
Imports System.Text.RegularExpressions

Namespace System.Management

	''' <summary>
	''' A WMI query held as its text.
	''' </summary>
	Public MustInherit Class ManagementQuery
		Private mQueryString As String

		Protected Sub New(ByVal query As String)
			mQueryString = query
		End Sub

		Public Overridable Property QueryString As String
			Get
				Return mQueryString
			End Get
			Set(ByVal value As String)
				mQueryString = value
			End Set
		End Property
	End Class

	Public Class ObjectQuery
		Inherits ManagementQuery

		Public Sub New(ByVal query As String)
			MyBase.New(query)
		End Sub
	End Class

	Public Class WqlObjectQuery
		Inherits ObjectQuery

		Public Sub New(ByVal query As String)
			MyBase.New(query)
		End Sub
	End Class

	''' <summary>
	''' Takes either a whole SELECT statement or a class name; a class name selects all its
	''' instances.
	''' </summary>
	Public Class SelectQuery
		Inherits WqlObjectQuery

		Public Sub New(ByVal queryOrClassName As String)
			MyBase.New(If(Regex.IsMatch(queryOrClassName, "^\s*select\s", RegexOptions.IgnoreCase), queryOrClassName, "select * from " & queryOrClassName))
		End Sub
	End Class

	''' <summary>
	''' The parts of a WQL statement of the form SELECT list FROM class [WHERE prop = value [AND ...]].
	''' </summary>
	Friend Class WqlStatement
		Public ClassName As String
		''' <summary>Nothing for "*".</summary>
		Public SelectedProperties As List(Of String)
		Public Conditions As New List(Of KeyValuePair(Of String, String))

		Public Shared Function Parse(ByVal query As String) As WqlStatement
			Dim m = Regex.Match(query, "^\s*select\s+(.+?)\s+from\s+(\w+)(?:\s+where\s+(.+?))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
			If Not m.Success Then Throw New ManagementException("Invalid query")
			Dim statement As New WqlStatement With {.ClassName = m.Groups(2).Value}
			If m.Groups(1).Value.Trim <> "*" Then
				statement.SelectedProperties = New List(Of String)
				For Each name In m.Groups(1).Value.Split(","c)
					statement.SelectedProperties.Add(name.Trim)
				Next
			End If
			If m.Groups(3).Success Then
				For Each condition In Regex.Split(m.Groups(3).Value, "\s+and\s+", RegexOptions.IgnoreCase)
					Dim c = Regex.Match(condition, "^\s*(\w+)\s*=\s*(?:'([^']*)'|""([^""]*)""|(\S+))\s*$")
					If Not c.Success Then Throw New ManagementException("Invalid query")
					Dim value = If(c.Groups(2).Success, c.Groups(2).Value, If(c.Groups(3).Success, c.Groups(3).Value, c.Groups(4).Value))
					statement.Conditions.Add(New KeyValuePair(Of String, String)(c.Groups(1).Value, value))
				Next
			End If
			Return statement
		End Function

		''' <summary>
		''' WQL compares strings without regard to case; numbers are compared in their text form.
		''' </summary>
		Public Function Matches(ByVal obj As ManagementBaseObject) As Boolean
			For Each condition In Conditions
				Dim value = obj.FindProperty(condition.Key)
				If value Is Nothing OrElse Not String.Equals(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture), condition.Value, StringComparison.OrdinalIgnoreCase) Then Return False
			Next
			Return True
		End Function
	End Class

End Namespace
