Partial Public Class frmMain
  ''' <summary>
  ''' Values of FormState: 1 = visible, 2 = hidden in the tray, 3 = terminated.
  ''' </summary>
  Public Enum eFormState
    Running = 1
    Hidden = 2
    Terminated = 3
  End Enum
End Class
