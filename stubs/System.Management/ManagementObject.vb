' Stands in for the object classes of the .NET Framework's System.Management (WMI): instances come
' from Win32Classes, which reads them from this machine.
Imports System.Text.RegularExpressions

Namespace System.Management

	''' <summary>
	''' A WMI object: named property values and, for instances, the methods of its class.
	''' </summary>
	Public Class ManagementBaseObject
		Implements IDisposable

		Friend ReadOnly ClassName As String
		Friend Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

		Friend Sub New(ByVal uClassName As String)
			ClassName = uClassName
		End Sub

		''' <summary>
		''' Throws ManagementException "Not found" for a property the object does not have, as WMI does.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
			Get
				Return GetPropertyValue(propertyName)
			End Get
		End Property

		Public Function GetPropertyValue(ByVal propertyName As String) As Object
			If Not Properties.ContainsKey(propertyName) Then Throw New ManagementException("Not found")
			Return Properties(propertyName)
		End Function

		''' <summary>
		''' The value of a property, or Nothing when there is none.
		''' </summary>
		Friend Function FindProperty(ByVal propertyName As String) As Object
			Dim value As Object = Nothing
			Properties.TryGetValue(propertyName, value)
			Return value
		End Function

		Public Overridable Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	''' <summary>
	''' A class instance. Built from a path of the form class.key="value", it is read by Get.
	''' </summary>
	Public Class ManagementObject
		Inherits ManagementBaseObject

		Private ReadOnly mPath As String
		Friend Methods As New Dictionary(Of String, Func(Of ManagementBaseObject))(StringComparer.OrdinalIgnoreCase)

		Friend Sub New(ByVal uClassName As String, ByVal uProperties As Dictionary(Of String, Object))
			MyBase.New(uClassName)
			Properties = uProperties
		End Sub

		Public Sub New(ByVal path As String)
			MyBase.New(path.Split("."c)(0))
			mPath = path
		End Sub

		''' <summary>
		''' Reads the instance named by the path; ManagementException "Not found" when there is none.
		''' </summary>
		Public Sub [Get]()
			Dim m = Regex.Match(mPath, "^\s*(\w+)\.(\w+)\s*=\s*(?:""([^""]*)""|'([^']*)'|(\S+))\s*$")
			If Not m.Success Then Throw New ManagementException("Invalid object path")
			Dim value = If(m.Groups(3).Success, m.Groups(3).Value, If(m.Groups(4).Success, m.Groups(4).Value, m.Groups(5).Value))
			Dim statement = WqlStatement.Parse(String.Format("select * from {0} where {1} = '{2}'", m.Groups(1).Value, m.Groups(2).Value, value))
			For Each instance In Win32Classes.GetInstances(statement.ClassName)
				If statement.Matches(instance) Then
					Properties = instance.Properties
					Methods = instance.Methods
					Return
				End If
			Next
			Throw New ManagementException("Not found")
		End Sub

		''' <summary>
		''' Runs a method of the instance's class; ManagementException "Method not found" for any other.
		''' </summary>
		Public Function InvokeMethod(ByVal methodName As String, ByVal inParameters As ManagementBaseObject, ByVal options As InvokeMethodOptions) As ManagementBaseObject
			Dim method As Func(Of ManagementBaseObject) = Nothing
			If Not Methods.TryGetValue(methodName, method) Then Throw New ManagementException("Method not found")
			Return method()
		End Function
	End Class

	''' <summary>
	''' A WMI class, named by its path.
	''' </summary>
	Public Class ManagementClass
		Inherits ManagementObject

		Public Sub New(ByVal path As String)
			MyBase.New(path)
		End Sub

		Public Function GetInstances() As ManagementObjectCollection
			Return New ManagementObjectCollection(Win32Classes.GetInstances(ClassName))
		End Function
	End Class

	Public Class InvokeMethodOptions
	End Class

	Public Class ManagementObjectCollection
		Implements IEnumerable, IDisposable

		Private ReadOnly mObjects As List(Of ManagementObject)

		Friend Sub New(ByVal uObjects As List(Of ManagementObject))
			mObjects = uObjects
		End Sub

		Public ReadOnly Property Count As Integer
			Get
				Return mObjects.Count
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return mObjects.GetEnumerator
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	''' <summary>
	''' Runs a WQL SELECT against the classes of Win32Classes.
	''' </summary>
	Public Class ManagementObjectSearcher
		Implements IDisposable

		Private ReadOnly mQuery As ObjectQuery

		Public Sub New(ByVal query As ObjectQuery)
			mQuery = query
		End Sub

		''' <summary>
		''' The instances that meet the WHERE conditions, holding only the selected properties.
		''' </summary>
		Public Function [Get]() As ManagementObjectCollection
			Dim statement = WqlStatement.Parse(mQuery.QueryString)
			Dim result As New List(Of ManagementObject)
			For Each instance In Win32Classes.GetInstances(statement.ClassName)
				If statement.Matches(instance) Then
					If statement.SelectedProperties IsNot Nothing Then
						Dim selected As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
						For Each name In statement.SelectedProperties
							If Not instance.Properties.ContainsKey(name) Then Throw New ManagementException("Invalid query")
							selected(name) = instance.Properties(name)
						Next
						instance.Properties = selected
					End If
					result.Add(instance)
				End If
			Next
			Return New ManagementObjectCollection(result)
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	Public Class ManagementException
		Inherits SystemException

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
	End Class

End Namespace
