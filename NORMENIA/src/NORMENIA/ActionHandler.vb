Namespace NORMENIA
''' <summary>
''' A parameterless method or lambda run on a control's thread through Invoke/BeginInvoke.
''' </summary>
Public Delegate Sub ActionHandler()
End Namespace
