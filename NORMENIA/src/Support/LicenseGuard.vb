' A single shared instance combines a key validator with a trial evaluation and decides whether
' the product may run. EnsureLicensed records the run date, then accepts a valid key, then a
' started trial that is still valid. Failing both, it shows the license dialog and repeats all
' checks after OK. The properties pass evaluation state through unchanged. GetFormattedKey splits
' the machine code into separated groups.
Namespace Support
Class LicenseGuard
    Private Shared _instance As LicenseGuard
    Private Const ProductCode As String = "478291273641"
    Private Const ProductName As String = "VALVOBEX NAV"
    Private _validator As LicenseValidator 'manages license through specified key algorithm
    Private _evaluation As NORMENIA.VALVOBEXLicense.Evaluation 'manages starting evaluation and remaining time
    Private Sub New()
        _validator = New LicenseValidator(ResourceStrings.GetString(86597), ResourceStrings.GetString(86622))
        _evaluation = New NORMENIA.VALVOBEXLicense.Evaluation() 'manages starting evaluation and remaining time
    End Sub
    ''' <summary>
    ''' Creates the instance lazily on first call. The return type is Object, so callers must cast
    ''' to LicenseGuard.
    ''' </summary>
    Public Shared Function GetInstance() As Object
        If (_instance Is Nothing) Then
            _instance = New LicenseGuard()
        End If
        Return _instance
    End Function

    ''' <summary>
    ''' This reports only the trial's validity. The key validator is consulted only by
    ''' EnsureLicensed.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _evaluation.IsValid
        End Get
    End Property
    Public ReadOnly Property IsTrialStarted() As Boolean
        Get
            Return _evaluation.IsStarted
        End Get
    End Property
    Public ReadOnly Property DaysRemaining() As Integer
        Get
            Return _evaluation.DaysRemaining
        End Get
    End Property
    Public ReadOnly Property Status() As String
        Get
            Return _evaluation.GetStatus()
        End Get
    End Property

    Public Function EnsureLicensed() As Boolean
        ' The run date is updated on every call, including each recursive one, before any check.
        _evaluation.UpdateLastRunDate()

        If _validator.IsValid Then
            Return True  'licensed, return true
        Else
            If _evaluation.IsStarted Then 'started
                If _evaluation.IsValid Then 'you have time
                    Return True 'return true, evaluation is still valid
                Else
                    'do nothing, proceed to licensing
                End If
            Else
                'evaluation didn't start, proceed to licensing
            End If
            ' OK does not grant access by itself. The recursive call re-runs every check, so the
            ' dialog reappears until a key or trial passes or the user cancels.
            If ShowLicenseDialog() Then
                Return EnsureLicensed()
            Else
                Return False
            End If
        End If
    End Function
    Private Function ShowLicenseDialog() As Boolean
        ' Using disposes the form on both return paths.
        Using f As New LicenseDialog()
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    Public Function StartTrial() As Boolean
        ' An evaluation that has already started is left as it is, not restarted.
        If Not _evaluation.IsStarted Then
            _evaluation.StartEvaluation()
        End If
    End Function
    Public Function ValidateKey(ByVal key As String) As Boolean
        Return _validator.TryActivate(key)
    End Function
    Public Function GetFormattedKey() As String
        ' Separators are inserted at 9, then 6, then 3, so earlier insertions do not shift later
        ' positions. A 12-character code ABCDEFGHIJKL becomes ABC, DEF, GHI, JKL joined by the
        ' separator. The code needs at least 9 characters, or Insert throws.
        Dim code As String = _validator.MachineCode
        code = code.Insert(9, ResourceStrings.GetString(11477))
        code = code.Insert(6, ResourceStrings.GetString(11477))
        code = code.Insert(3, ResourceStrings.GetString(11477))
        Return code
    End Function
End Class
End Namespace
