Option Strict On
Option Explicit On

Imports System


''' <summary>
''' Each of these four handlers takes the sender and a completion args type of its own, so the
''' handlers cannot be swapped between the three events.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub updateDorsarioDataCompletedEventHandler(ByVal sender As Object, ByVal e As updateDorsarioDataCompletedEventArgs)

''' <summary>
''' Raised with getVehicleDataCompletedEventArgs, whose Result gives a getVehicleDataResponseType.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub getVehicleDataCompletedEventHandler(ByVal sender As Object, ByVal e As getVehicleDataCompletedEventArgs)

''' <summary>
''' Its args class reads its Result as downloadDorsarioDataResponseType.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub downloadDorsarioDataCompletedEventHandler(ByVal sender As Object, ByVal e As downloadDorsarioDataCompletedEventArgs)

''' <summary>
''' Its args class reads its Result as activateApplicationResponseType.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub activateApplicationCompletedEventHandler(ByVal sender As Object, ByVal e As activateApplicationCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class getVehicleDataCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the values handed over on completion; Result reads only element 0, so any further
    ''' elements are never read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only code in the same assembly creates these args; the array is stored as given,
    ''' with no check of its length or contents.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As getVehicleDataResponseType
        Get
            ' RaiseExceptionIfNecessary throws when the operation failed (a
            ' TargetInvocationException wrapping Error) or was cancelled
            ' (InvalidOperationException), so a result is read only after a successful call.
            Me.RaiseExceptionIfNecessary
            ' CType under Option Strict On needs a matching type: an element of another type
            ' throws InvalidCastException, and a Nothing or empty array fails before the cast.
            Return CType(Me.results(0),getVehicleDataResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class updateDorsarioDataCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Same storage as in getVehicleDataCompletedEventArgs: element 0 later becomes the
        ' updateDorsarioDataResponseType.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As updateDorsarioDataResponseType
        Get
            ' Checked before the cast, so a failed or cancelled update shows up as that exception
            ' here instead of as a cast error.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),updateDorsarioDataResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class activateApplicationCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The array reference is kept, not copied, so later changes to the array show in Result.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As activateApplicationResponseType
        Get
            ' As in the other args classes, a failed or cancelled activation throws here.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),activateApplicationResponseType)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class downloadDorsarioDataCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As downloadDorsarioDataResponseType
        Get
            ' Error and cancellation are checked first; only then is element 0 cast to
            ' downloadDorsarioDataResponseType.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),downloadDorsarioDataResponseType)
        End Get
    End Property
End Class
