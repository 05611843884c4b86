Option Strict On
Option Explicit On

Imports System


''' <summary>
''' Each of these three handlers takes the sender and a completion args type of its own, so the
''' handlers cannot be swapped between the three events.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub updateDorsarioDataCompletedEventHandler(ByVal sender As Object, ByVal e As updateDorsarioDataCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub getVehicleDataCompletedEventHandler(ByVal sender As Object, ByVal e As getVehicleDataCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub downloadDorsarioDataCompletedEventHandler(ByVal sender As Object, ByVal e As downloadDorsarioDataCompletedEventArgs)
