Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Permissions
Imports Support


Namespace NORMENIA.VALVOBEXLicense
''' <summary>
''' Summary description for VALVOBEXEvaluationLicense
''' </summary>
Public Class Evaluation
    ' -- constants --
    ' names for subkeys
    Private Const _subKeyIdName As String = "id"
    Private Const _subKeyClassName As String = "class"
    Private Const _tempFileName As String = "qhzh18fk0.bin"

    ' -- private variables --

    ' length of evaluation period
    Private ReadOnly _evaluationLength As TimeSpan = New TimeSpan(15, 0, 0, 0)

    ' start date of evaluation
    Private _startDate As DateTime

    ' last date program was run during evaluation period
    Private _lastRunDate As DateTime

    ' true if evaluation has been started (_startDate and _lastRunDate
    ' should be valid)
    Private _isStarted As Boolean = False

    ' encryption key
    Private _encrypt As Encryption = New Encryption("YOUR_ENCRYPTION_KEY")

    ' -- constructor --
    Public Sub New()
        Try
            CheckRegistryPermissions()

            ' read start and last run date, aligning registry and file where needed
            CreateEvaluationLicenseIfNeeded()

        Catch ex As Exception
            _isStarted = True
            _startDate = DateTime.MinValue
            _lastRunDate = DateTime.MinValue
        End Try
    End Sub


    ' -- public properties --

    ''' <summary>
    ''' Returns true if the program is allowed to run, regardless of whether its the final release or evaluation version
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Dim valid As Boolean = True

            ' the evaluation must have been started
            valid = valid And _isStarted


            ' check that the evaluation period has not yet elapsed
            valid = valid AndAlso _startDate + _evaluationLength > DateTime.Now

            ' check that time has not been tampered with by moving it back
            valid = valid AndAlso DateTime.Now > _lastRunDate

            ' check that time has not been tampered with by moving it back
            valid = valid AndAlso DateTime.Now > _startDate

            Return valid
        End Get
    End Property


    ''' <summary>
    ''' Returns true if the evaluation has been started, either by this run
    ''' of the program or on a previous one.
    ''' </summary>
    Public ReadOnly Property IsStarted() As Boolean
        Get
            Return _isStarted
        End Get
    End Property


    ' -- private (read-only) methods --

    ''' <summary>
    ''' Makes call to registry that will throw SecurityException if necessary permissions are not granted
    ''' </summary>
    Private Sub CheckRegistryPermissions()
        Dim regPermissions As RegistryPermission = New RegistryPermission(PermissionState.Unrestricted)
    End Sub


    ' aligns registry and temp file if a license exists in either of them,
    ' then reads start and last run date from the registry
    Private Sub CreateEvaluationLicenseIfNeeded()
        ' quick exit if no evidence that a license has yet been created
        If Not EvaluationLicenseInRegistryExists() And Not EvaluationLicenseInFileExists() Then
            Return
        End If

        ' first create in registry or file if missing in one of them
        Try
            CreateEvaluationLicenseFile()
        Catch e As Exception
            ' ignore error
        End Try

        ' next read start and last run date from the registry
        Try
            ReadEvaluationFromReg()
            ReadLastRunDateFromReg()
        Catch e As Exception
            ' restore the registry from the file and read again
            CreateEvaluationLicenseFromFile()
            ReadEvaluationFromReg()
            ReadLastRunDateFromReg()
        End Try


    End Sub


    ' reads the evaluation start date from the registry
    Private Sub ReadEvaluationFromReg()
        _startDate = GetEvaluationStartDateFromReg("startTime")
        _isStarted = Not (_startDate = DateTime.MinValue)
    End Sub

    ' reads the evaluation last run date from the registry
    Private Sub ReadLastRunDateFromReg()
        _lastRunDate = GetEvaluationStartDateFromReg(ResourceStrings.GetString(85987))
    End Sub

    ' retrieves an evaluation date stored under the given value name in the registry
    Private Function GetEvaluationStartDateFromReg(ByVal key As String) As DateTime

        Dim _hklm As RegistryKey = Registry.LocalMachine
        Dim _evalSubKey As String = CStr(_hklm.OpenSubKey("c0f1774e29ff447498dfbcb5b0e9f8d0").OpenSubKey("5355925afa2843bf83d12028fb8028d7", True).OpenSubKey("2285e022e00947dc9b10a32cb451098b").GetValue(key))

        Dim _evaluationStartTicks As String = _encrypt.DecodeString(_evalSubKey)
        Dim _evaluationStartTicksAsLong As Long

        If Long.TryParse(_evaluationStartTicks, _evaluationStartTicksAsLong) Then
            Return New DateTime(_evaluationStartTicksAsLong)
        Else
            Return DateTime.MinValue
        End If

    End Function

    ' retrieves the evaluation start date from the temp file if it exists
    Private Function GetEvaluationStartDateFromFile() As DateTime
        Const licenseFileName As String = "qhzh18fk0.bin"
        Dim licFile As String = Path.Combine(Path.GetTempPath, licenseFileName)

        Dim _evalSubKey As String
        Using reader As New StreamReader(licFile)
            _evalSubKey = reader.ReadLine
        End Using

        Dim _evaluationStartTicks As String = _encrypt.DecodeString(_evalSubKey)
        Dim _evaluationStartTicksAsLong As Long

        If Long.TryParse(_evaluationStartTicks, _evaluationStartTicksAsLong) Then
            Return New DateTime(_evaluationStartTicksAsLong)
        Else
            Return DateTime.MinValue
        End If

    End Function

    ' retrieves the evaluation last run date from the temp file if it exists
    Private Function GetEvaluationLastRunDateFromFile() As DateTime
        Dim licFile As String = Path.Combine(Path.GetTempPath, _tempFileName)

        Dim _evalSubKey As String
        Using reader As New StreamReader(licFile)
            ' don't need first (start time) line
            reader.ReadLine()
            _evalSubKey = reader.ReadLine
        End Using

        Dim _evaluationLastRunTicks As String = _encrypt.DecodeString(_evalSubKey)
        Dim _evaluationLastRunTicksAsLong As Long

        If Long.TryParse(_evaluationLastRunTicks, _evaluationLastRunTicksAsLong) Then
            Return New DateTime(_evaluationLastRunTicksAsLong)
        Else
            Return DateTime.MinValue
        End If

    End Function

    ' returns true if the VALVOBEX Evaluation License is found in the registry
    Private Function EvaluationLicenseInRegistryExists() As Boolean

        ' checks the existence of the following key
        ' ["c0f1774e29ff447498dfbcb5b0e9f8d0"]["5355925afa2843bf83d12028fb8028d7"]["2285e022e00947dc9b10a32cb451098b"]

        Dim _localMachine As RegistryKey = Registry.LocalMachine
        Dim _subKeyNames As List(Of String) = New List(Of String)

        _subKeyNames.AddRange(_localMachine.GetSubKeyNames)
        _subKeyNames = ConvertListToLowerCase(_subKeyNames)
        If _subKeyNames.Contains("c0f1774e29ff447498dfbcb5b0e9f8d0") = False Then Return False
        _subKeyNames.Clear()

        _localMachine = _localMachine.OpenSubKey("c0f1774e29ff447498dfbcb5b0e9f8d0")
        _subKeyNames.AddRange(_localMachine.GetSubKeyNames)
        _subKeyNames = ConvertListToLowerCase(_subKeyNames)
        If _subKeyNames.Contains("5355925afa2843bf83d12028fb8028d7") = False Then Return False
        _subKeyNames.Clear()

        _localMachine = _localMachine.OpenSubKey("5355925afa2843bf83d12028fb8028d7")
        _subKeyNames.AddRange(_localMachine.GetSubKeyNames)
        _subKeyNames = ConvertListToLowerCase(_subKeyNames)
        If _subKeyNames.Contains("2285e022e00947dc9b10a32cb451098b") = False Then Return False
        _subKeyNames.Clear()

        ' check if last key has values for start time and last run time
        _localMachine = _localMachine.OpenSubKey("2285e022e00947dc9b10a32cb451098b")
        _subKeyNames.AddRange(_localMachine.GetValueNames)
        If _subKeyNames.Contains("startTime") = False Or _subKeyNames.Contains(ResourceStrings.GetString(85987)) = False Then Return False

        Return True

    End Function

    ' returns a copy of the list with all items in lower case
    Public Function ConvertListToLowerCase(ByVal list As List(Of String)) As List(Of String)
        Dim lowerCaseList As List(Of String) = New List(Of String)
        For Each item As String In list
            lowerCaseList.Add(item.ToLower)
        Next
        Return lowerCaseList
    End Function

    ' returns true if the VALVOBEX Evaluation License is found in the temp directory
    Private Function EvaluationLicenseInFileExists() As Boolean
        ' check if license file exists in the temp directory

        Dim _licenseFilePath As String = Path.Combine(Path.GetTempPath, _tempFileName)
        Return File.Exists(_licenseFilePath)
    End Function

    ' creates a license in the registry using only the data from the temp file
    Private Sub CreateEvaluationLicenseFromFile()
        Dim _evaluationStartDate As DateTime = GetEvaluationStartDateFromFile()
        Dim _evaluationLastRunDate As DateTime = GetEvaluationLastRunDateFromFile()

        CreateEvaluationStartDateInReg(_evaluationStartDate)
        CreateEvaluationLastRunDateInReg(_evaluationLastRunDate)
    End Sub

    ' creates a license in the temp file using only the data from the registry
    Private Sub CreateEvaluationLicenseFromRegistry()
        Dim _evaluationStartDate As DateTime = GetEvaluationStartDateFromReg("startTime")
        Dim _evaluationLastRunDate As DateTime = GetEvaluationStartDateFromReg(ResourceStrings.GetString(85987))

        CreateEvaluationStartDateInFile(_evaluationStartDate)
        CreateEvaluationLastRunDateInFile(_evaluationLastRunDate)

    End Sub


    ' -- public methods (used for testing as well)
    Public Sub StartEvaluation()
        ' quick exit if a start date has already been determined
        If _isStarted Then
            Return
        End If

        ' set start and last run time to be the current date
        Dim currentTime As DateTime = DateTime.Now
        _startDate = currentTime
        _lastRunDate = currentTime

        ' store encrypted start date in registry and as temp file
        CreateEvaluationStartDateInReg(currentTime)
        CreateEvaluationStartDateInFile(currentTime)

        _isStarted = True
    End Sub

    ' update the last run date; only useful if program is allowed to run
    Public Sub UpdateLastRunDate()
        _lastRunDate = DateTime.Now

        ' store encrypted last run date in registry and as temp file
        CreateEvaluationLastRunDateInReg(_lastRunDate)
        CreateEvaluationLastRunDateInFile(_lastRunDate)

    End Sub

    Public Function DaysRemaining() As Integer
        If Not IsStarted Then
            Return -1
        End If

        If Not IsValid Then
            Return 0
        End If

        Return CInt(Math.Ceiling((_startDate + _evaluationLength - DateTime.Now).TotalDays))

    End Function

    Public Function GetStatus() As String
        Return Nothing
    End Function


    ' -- private methods  --

    ' stores the given Start DateTime in the registry
    Private Sub CreateEvaluationStartDateInReg(ByVal evaluationStartDateTime As DateTime)
        ' stores the data as the last item in 
        ' ["c0f1774e29ff447498dfbcb5b0e9f8d0"]["5355925afa2843bf83d12028fb8028d7"]["2285e022e00947dc9b10a32cb451098b"]

        Dim _evaluationStartDate As String = evaluationStartDateTime.Ticks.ToString
        Dim _evaluationStartDateEncoded As String = _encrypt.EncodeString(_evaluationStartDate)

        Dim _hklm As RegistryKey = Registry.LocalMachine
        _hklm.CreateSubKey("c0f1774e29ff447498dfbcb5b0e9f8d0").CreateSubKey("5355925afa2843bf83d12028fb8028d7").CreateSubKey("2285e022e00947dc9b10a32cb451098b").SetValue("startTime", _evaluationStartDateEncoded, RegistryValueKind.String)

    End Sub

    ' stores the given Start DateTime as the first line of the temp file
    Private Sub CreateEvaluationStartDateInFile(ByVal evaluationStartDateTime As DateTime)
        Dim _evaluationStartDate As String = evaluationStartDateTime.Ticks.ToString
        Dim _evaluationStartDateEncoded As String = _encrypt.EncodeString(_evaluationStartDate)

        Dim licFile As String = Path.Combine(Path.GetTempPath, "qhzh18fk0.bin")

        If File.Exists(licFile) Then

            Dim _secondLine As String
            Dim _thirdLine As String
            Using reader As New StreamReader(licFile)
                _secondLine = reader.ReadLine
                _thirdLine = reader.ReadLine
            End Using

            Using sw = New StreamWriter(licFile, False)
                sw.WriteLine(_evaluationStartDateEncoded)
                sw.WriteLine(_thirdLine)
            End Using
        Else
            Using licenseStream As FileStream = File.Create(licFile)
                Using sw = New StreamWriter(licenseStream)
                    sw.WriteLine(_evaluationStartDateEncoded)
                    sw.WriteLine("")
                End Using
            End Using
        End If

    End Sub

    ' stores the given Last Run DateTime in the registry
    Private Sub CreateEvaluationLastRunDateInReg(ByVal evaluationLastRunDateTime As DateTime)
        ' stores the data as the last item in 
        ' ["c0f1774e29ff447498dfbcb5b0e9f8d0"]["5355925afa2843bf83d12028fb8028d7"]["2285e022e00947dc9b10a32cb451098b"]

        Dim _evaluationLastRunDate As String = evaluationLastRunDateTime.Ticks.ToString
        Dim _evaluationLastRunDateEncoded As String = _encrypt.EncodeString(_evaluationLastRunDate)

        Dim _hklm As RegistryKey = Registry.LocalMachine
        _hklm.CreateSubKey("c0f1774e29ff447498dfbcb5b0e9f8d0").CreateSubKey("5355925afa2843bf83d12028fb8028d7").CreateSubKey("2285e022e00947dc9b10a32cb451098b").SetValue(ResourceStrings.GetString(85987), _evaluationLastRunDateEncoded, RegistryValueKind.String)

    End Sub

    ' stores the given Last Run DateTime as the second line of the temp file
    Private Sub CreateEvaluationLastRunDateInFile(ByVal evaluationLastRunDateTime As DateTime)
        Dim _evaluationLastRunDate As String = evaluationLastRunDateTime.Ticks.ToString
        Dim _evaluationLastRunDateEncoded As String = _encrypt.EncodeString(_evaluationLastRunDate)

        Dim licFile As String = Path.Combine(Path.GetTempPath, "qhzh18fk0.bin")

        If EvaluationLicenseInFileExists() Then
            Dim _firstLine As String
            Dim _thirdLine As String
            Using reader As New StreamReader(licFile)
                _firstLine = reader.ReadLine
                _thirdLine = reader.ReadLine
            End Using

            Using sw = New StreamWriter(licFile, False)
                sw.WriteLine(_firstLine)
                sw.WriteLine(_evaluationLastRunDateEncoded)

            End Using
        Else
            Using licenseStream As FileStream = File.Create(licFile)

                Using sw = New StreamWriter(licenseStream)
                    sw.WriteLine("")
                    sw.WriteLine(_evaluationLastRunDateEncoded)
                End Using
            End Using
        End If

    End Sub

    ' creates the license where it is missing, based only on the data that already exists
    Private Sub CreateEvaluationLicenseFile()
        ' various cases to handle
        '    1.) aligned keys; nothing to do
        '    2.) temp file, but no registry keys, turn temp file keys into registry keys
        '    3.) no temp file, but registry keys, turn registry keys into temp file keys
        '    4.) no temp file, no registry keys, do nothing

        If EvaluationLicenseInFileExists() And Not EvaluationLicenseInRegistryExists() Then
            CreateEvaluationLicenseFromFile()
        ElseIf EvaluationLicenseInRegistryExists() And Not EvaluationLicenseInFileExists() Then
            CreateEvaluationLicenseFromRegistry()
        End If

    End Sub


End Class
End Namespace
