' Wraps the accelerometer service contract as a WCF client. Each operation forwards unchanged to
' the channel that ClientBase opens for IAccelerometerService, so calls travel over whatever
' binding and address the chosen constructor set up. The constructors differ only in where that
' endpoint comes from: configuration, configuration with an overriding address, or an explicit
' binding.
Namespace NORMENIA.AccelerometerServiceReference
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class AccelerometerServiceClient
        Inherits System.ServiceModel.ClientBase(Of NORMENIA.AccelerometerServiceReference.IAccelerometerService)
        Implements NORMENIA.AccelerometerServiceReference.IAccelerometerService
        
        ''' <summary>
        ''' Takes the endpoint for this contract from the application configuration file.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Ignores configuration entirely, so the caller's binding must match the service's.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function Start() As Boolean Implements NORMENIA.AccelerometerServiceReference.IAccelerometerService.Start
            Return MyBase.Channel.Start
        End Function
        
        Public Sub [Stop]() Implements NORMENIA.AccelerometerServiceReference.IAccelerometerService.Stop
            MyBase.Channel.Stop
        End Sub
        
        ''' <summary>
        ''' The client only relays the call, and any resetting is done by the service behind the
        ''' channel.
        ''' </summary>
        Public Function GetAccelerometerStringAndReset() As String Implements NORMENIA.AccelerometerServiceReference.IAccelerometerService.GetAccelerometerStringAndReset
            Return MyBase.Channel.GetAccelerometerStringAndReset
        End Function
        
        Public Sub Reset() Implements NORMENIA.AccelerometerServiceReference.IAccelerometerService.Reset
            MyBase.Channel.Reset
        End Sub
    End Class
End Namespace
