' Declares the client-side WCF contract for a remote accelerometer service, with four
' request-reply operations whose SOAP actions are fixed by their attributes.
Option Strict On
Option Explicit On


Namespace NORMENIA.AccelerometerServiceReference
    
    ''' <summary>
    ''' ConfigurationName must match the contract named by the client endpoint in the application
    ''' configuration, or the channel cannot be built.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="AccelerometerServiceReference.IAccelerometerService")>  _
    Public Interface IAccelerometerService
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAccelerometerService/Start", ReplyAction:="http://tempuri.org/IAccelerometerService/StartResponse")>  _
        Function Start() As Boolean
        
        ''' <summary>
        ''' Stop is bracketed because it is a reserved Visual Basic keyword.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAccelerometerService/Stop", ReplyAction:="http://tempuri.org/IAccelerometerService/StopResponse")>  _
        Sub [Stop]()
        
        ''' <summary>
        ''' The ReplyAction is concatenated across lines only for length and forms one continuous
        ''' action name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAccelerometerService/GetAccelerometerStringAndReset", ReplyAction:="http://tempuri.org/IAccelerometerService/GetAccelerometerStringAndResetRespon"& _
            "se")>  _
        Function GetAccelerometerStringAndReset() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAccelerometerService/Reset", ReplyAction:="http://tempuri.org/IAccelerometerService/ResetResponse")>  _
        Sub Reset()
    End Interface
    
End Namespace
