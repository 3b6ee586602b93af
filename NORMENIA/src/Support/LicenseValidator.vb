Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Support
Friend Class LicenseValidator
    Private keyDigits As String
    Private versionString As String
    Private Const LicenseFileName As String = "License.txt"
    Private licensed As Boolean
    Private machineSerial As String '2=SNo
    Private activationKey As String '1=ActKey
    Private errorCode As Integer '0=No error, 1=License file does not exist, -1=Error retrieving license file
    Private encryptor As NORMENIA.Encryption

    Private Declare Ansi Function GetComputerName Lib "kernel32.dll" Alias "GetComputerNameA" (ByRef lpBuffer As String, ByRef nSize As Integer) As Integer
    Private Declare Ansi Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByRef lpRootPathName As String, ByRef lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByRef lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer

    Public Sub New(ByVal address As String, ByVal version As String)
        Me.keyDigits = ResourceStrings.GetString(86597)
        Me.versionString = My.Settings.NORMENIA_Version

        Me.encryptor = New NORMENIA.Encryption("ENCRYPTION_KEY_PLACEHOLDER")

        'True if license checks out, false otherwise
        Me.licensed = False

        Me.keyDigits = keyDigits
        Me.versionString = version

        If Me.IsSupportedWindowsVersion() Then
            Me.machineSerial = Me.GetStoredSerial()
        Else
            Me.GenerateHardwareSerial()
        End If

        Me.ComputeActivationKey()
        Me.CheckLicenseFile()
    End Sub

    Public Sub New()
        Me.keyDigits = ResourceStrings.GetString(86597)
        Me.versionString = My.Settings.NORMENIA_Version

        Me.encryptor = New NORMENIA.Encryption("ENCRYPTION_KEY_PLACEHOLDER")

        'True if license checks out, false otherwise
        Me.licensed = False

        Me.keyDigits = keyDigits
        Me.versionString = Me.versionString

        If Me.IsSupportedWindowsVersion() Then
            Me.machineSerial = Me.GetStoredSerial()
        Else
            Me.GenerateHardwareSerial()
        End If

        Me.ComputeActivationKey()
        Me.CheckLicenseFile()
    End Sub

    Public ReadOnly Property IsValid() As Boolean
        Get
            Return Me.licensed
        End Get
    End Property

    Public ReadOnly Property MachineCode() As String
        Get
            Return Me.machineSerial
        End Get
    End Property

    Public ReadOnly Property ExpectedLicense() As String
        Get
            Return Me.activationKey
        End Get
    End Property

    Public ReadOnly Property StatusCode() As Integer
        Get
            Return Me.errorCode
        End Get
    End Property

    Private Function GetStoredSerial() As String
        Dim serial As String = ""

        serial = Me.ReadRegistryValue("vrSerial")

        If serial = "" Then

            Dim r As New Random()

            For i As Integer = 0 To 3
                serial += Convert.ToString(r.[Next](100, 999))

            Next

            Me.SaveSerial(serial)

        End If

        Return serial

    End Function

    Private Function ReadRegistryValue(ByVal valueName As String) As String
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE").CreateSubKey("IXDATEC").CreateSubKey("Settings").SetValue("remotekey", "", Microsoft.Win32.RegistryValueKind.String)

        Dim address As String
        Dim c As String

        If Not IsDBNull(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE").OpenSubKey("IXDATEC", True).OpenSubKey("Settings").GetValue(valueName)) Then
            Dim vrStr As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE").OpenSubKey("IXDATEC", True).OpenSubKey("Settings").GetValue(valueName))

            If vrStr Is Nothing Then
                address = ""
            Else
                c = Me.encryptor.DecodeString(vrStr)

                Try
                    address = c
                Catch ex As Exception
                    address = ""
                End Try

            End If

        Else
            address = ""
        End If

        Return address

    End Function

    Private Sub SaveSerial(ByVal serial As String)
        Dim address As String
        address = Me.encryptor.EncodeString(serial)

        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE").CreateSubKey("IXDATEC").CreateSubKey("Settings").SetValue("vrSerial", address, Microsoft.Win32.RegistryValueKind.String)

    End Sub

    Private Sub GenerateHardwareSerial()
        Dim intTemp As Integer = 0
        Dim IC As Integer = 0
        Dim Temp2 As Integer = 0
        Dim allParams(3) As String
        Dim serialArray(3) As String
        Try
        Catch ex As Exception
        End Try

        allParams(0) = Me.GetCpuId()
        allParams(1) = Me.GetBoardSerial()
        allParams(2) = Me.GetComputerNameString()
        allParams(3) = Me.GetVolumeSerial()

        For j As Integer = 0 To 3
            Temp2 = 0
            IC = Len(allParams(j))

            For intTemp = 1 To IC
                Temp2 = Temp2 + Asc(Mid(allParams(j), intTemp, 1))
            Next
            serialArray(j) = Right("000" + Trim(Str(Temp2 Mod 1000)), 3)
        Next
        Me.machineSerial = ""
        For i As Integer = 0 To 3
            Me.machineSerial += serialArray(i)
        Next

    End Sub

    Private Function GetCpuId() As String
        Dim m As Management.ManagementObjectSearcher
        Dim mo As Management.ManagementObject
        Try
            Dim lookupLst As New List(Of String)
            m = New Management.ManagementObjectSearcher("select * from Win32_processor")
            For Each mo In m.Get()
                lookupLst.Add(mo("ProcessorId").ToString())
            Next
            lookupLst.Sort()
            Return lookupLst.Item(0)
        Catch ex As Exception
            Return ResourceStrings.GetString(78127)
        Finally
            If m IsNot Nothing Then m.Dispose()
            If mo IsNot Nothing Then mo.Dispose()
        End Try
    End Function

    Private Function GetBoardSerial() As String
        Dim m As Management.ManagementObjectSearcher
        Dim mo As Management.ManagementObject
        Try
            Dim lookupLst As New List(Of String)


            m = New Management.ManagementObjectSearcher("select * from Win32_baseboard")
            For Each mo In m.Get()
                lookupLst.Add(mo("SerialNumber").ToString())
            Next
            lookupLst.Sort()
            Return lookupLst.Item(0)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return ResourceStrings.GetString(78127)
        Finally
            If m IsNot Nothing Then m.Dispose()
            If mo IsNot Nothing Then mo.Dispose()
        End Try
    End Function

    Private Function GetComputerNameString() As String
        Try
            Dim serial As String = Space(255)
            Dim serial_size As Integer = 255
            GetComputerName(serial, serial_size)
            serial = Left(serial, InStr(serial, " ") - 1)
            Return serial
        Catch ex As Exception
            Return ResourceStrings.GetString(78127)
        End Try
    End Function

    Private Function GetVolumeSerial() As String
        'This function checks the serial number of C:\So$ serial can be changed during a file system format. 
        Try
            Dim CL As String = Space(256)
            Dim SN As String = Space(256)
            Dim VS As Integer
            Dim FS As Integer
            Dim LN As Integer
            Dim S As Integer
            S = GetVolumeInformation("C:\", CL, Len(CL), VS, LN, FS, SN, Len(SN))
            Return Trim(Str(VS))
        Catch
            Return ResourceStrings.GetString(78127)
        End Try
    End Function

    Private Sub ComputeActivationKey()
        Me.activationKey = ""
        Dim secondstring As String = ""
        Dim tempInt As Integer = 0

        secondstring = (Mid(Me.machineSerial, 1, 1) + Mid(Me.machineSerial, 4, 1) + Mid(Me.machineSerial, 8, 1) + Mid(Me.machineSerial, 12, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 1, 1)) Mod 10)
        Me.activationKey = Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 3, 1) + Mid(Me.machineSerial, 5, 1) + Mid(Me.machineSerial, 7, 1) + Mid(Me.machineSerial, 10, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 2, 1))) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 2, 1) + Mid(Me.machineSerial, 6, 1) + Mid(Me.machineSerial, 9, 1) + Mid(Me.machineSerial, 11, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 3, 1)) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 3, 1) + Mid(Me.machineSerial, 3, 1) + Mid(Me.machineSerial, 2, 1) + Mid(Me.machineSerial, 1, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 4, 1))) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 4, 1) + Mid(Me.machineSerial, 5, 1) + Mid(Me.machineSerial, 6, 1) + Mid(Me.machineSerial, 4, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 5, 1)) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 7, 1) + Mid(Me.machineSerial, 8, 1) + Mid(Me.machineSerial, 9, 1) + Mid(Me.machineSerial, 9, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 6, 1)) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 12, 1) + Mid(Me.machineSerial, 10, 1) + Mid(Me.machineSerial, 11, 1) + Mid(Me.machineSerial, 11, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 7, 1))) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 9, 1) + Mid(Me.machineSerial, 7, 1) + Mid(Me.machineSerial, 8, 1) + Mid(Me.machineSerial, 2, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 8, 1)) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 4, 1) + Mid(Me.machineSerial, 4, 1) + Mid(Me.machineSerial, 2, 1) + Mid(Me.machineSerial, 12, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 9, 1))) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 6, 1) + Mid(Me.machineSerial, 2, 1) + Mid(Me.machineSerial, 9, 1) + Mid(Me.machineSerial, 10, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 10, 1)) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 11, 1) + Mid(Me.machineSerial, 8, 1) + Mid(Me.machineSerial, 9, 1) + Mid(Me.machineSerial, 2, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 11, 1))) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))

        secondstring = (Mid(Me.machineSerial, 12, 1) + Mid(Me.machineSerial, 3, 1) + Mid(Me.machineSerial, 7, 1) + Mid(Me.machineSerial, 11, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 12, 1)) Mod 10)
        Me.activationKey &= Trim(Str(tempInt))
    End Sub

    Private Sub CheckLicenseFile()

        Try
            Dim licFile As String = IO.Path.Combine(Application.StartupPath, "License.txt")
            If Not IO.File.Exists(licFile) Then
                Me.licensed = False
                Me.errorCode = 1

                Exit Sub
            Else

                Dim s As String

                Using licSR As New IO.StreamReader(licFile)

                    Dim line As String = licSR.ReadLine()

                    While Not line.Contains("ActKey: ")

                        line = licSR.ReadLine()

                    End While

                    s = line.Replace("ActKey: ", "").Trim()

                End Using

                Me.licensed = (s = Me.activationKey)
                Me.errorCode = 0

            End If

        Catch ex As Exception
            Me.licensed = False
            Me.errorCode = -1

        End Try

    End Sub

    Public Function TryActivate(ByVal activationCode As String) As Boolean
        Try
            Dim licFile As String = IO.Path.Combine(Application.StartupPath, "License.txt")
            If activationCode <> Me.activationKey Then
                If Not IO.File.Exists(licFile) Then
                    Me.errorCode = 1
                Else
                    Me.errorCode = 0
                End If

                Me.licensed = False

                Return False
            End If

            'write the license file
            Using licSW As New IO.StreamWriter(licFile, False)
                licSW.WriteLine("VerLic: " & Me.versionString & ";")
                licSW.WriteLine("")
                licSW.WriteLine(ResourceStrings.GetString(86377) & activationCode)
                licSW.WriteLine("")
                licSW.WriteLine("Details:")
                licSW.WriteLine("This product is licensed to:")
                licSW.WriteLine("Machine:")
                licSW.WriteLine("Fingerprint:")
                licSW.WriteLine(ResourceStrings.GetString(86552))
            End Using

            Me.licensed = True
            Me.errorCode = 0

            Return True

        Catch ex As Exception
            Me.licensed = False
            Me.errorCode = -1

            Return False

        End Try

    End Function

    Public Function ComputeLicenseCode(ByVal serialNumber As String) As String
        '2=SNo
        Dim secondstring As String
        Dim tempInt As Integer
        Dim conversionString As String = ""

        secondstring = (Mid(serialNumber, 1, 1) + Mid(serialNumber, 4, 1) + Mid(serialNumber, 8, 1) + Mid(serialNumber, 12, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 1, 1)) Mod 10)
        conversionString = Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 3, 1) + Mid(serialNumber, 5, 1) + Mid(serialNumber, 7, 1) + Mid(serialNumber, 10, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 2, 1))) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 2, 1) + Mid(serialNumber, 6, 1) + Mid(serialNumber, 9, 1) + Mid(serialNumber, 11, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 3, 1)) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 3, 1) + Mid(serialNumber, 3, 1) + Mid(serialNumber, 2, 1) + Mid(serialNumber, 1, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 4, 1))) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 4, 1) + Mid(serialNumber, 5, 1) + Mid(serialNumber, 6, 1) + Mid(serialNumber, 4, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 5, 1)) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 7, 1) + Mid(serialNumber, 8, 1) + Mid(serialNumber, 9, 1) + Mid(serialNumber, 9, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 6, 1)) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 12, 1) + Mid(serialNumber, 10, 1) + Mid(serialNumber, 11, 1) + Mid(serialNumber, 11, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 7, 1))) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 9, 1) + Mid(serialNumber, 7, 1) + Mid(serialNumber, 8, 1) + Mid(serialNumber, 2, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 8, 1)) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 4, 1) + Mid(serialNumber, 4, 1) + Mid(serialNumber, 2, 1) + Mid(serialNumber, 12, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 9, 1))) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 6, 1) + Mid(serialNumber, 2, 1) + Mid(serialNumber, 9, 1) + Mid(serialNumber, 10, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 10, 1)) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 11, 1) + Mid(serialNumber, 8, 1) + Mid(serialNumber, 9, 1) + Mid(serialNumber, 2, 1))
        tempInt = CInt((Val(secondstring) + Val(Mid(Me.keyDigits, 11, 1))) Mod 10)
        conversionString &= Trim(Str(tempInt))

        secondstring = (Mid(serialNumber, 12, 1) + Mid(serialNumber, 3, 1) + Mid(serialNumber, 7, 1) + Mid(serialNumber, 11, 1))
        tempInt = CInt(Val(secondstring) * Val(Mid(Me.keyDigits, 12, 1)) Mod 10)
        conversionString &= Trim(Str(tempInt))

        Return conversionString
    End Function

    Public Function IsSupportedWindowsVersion() As Boolean
        Select Case Environment.OSVersion.Platform

            Case PlatformID.Win32NT

                Select Case Environment.OSVersion.Version.Major

                    Case 3
                        Return False
                    Case 4
                        Return False
                    Case 5

                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                Return False
                            Case 1
                                Return True 'XP
                            Case 2
                                Return True
                        End Select

                    Case 6

                        Select Case Environment.OSVersion.Version.Minor
                            Case 0 'Vista 
                                Return False
                            Case 1 '7
                                Return False
                            Case 2 '8
                                Return False
                            Case 3 '8.1
                                Return False
                        End Select

                End Select

            Case PlatformID.WinCE
                Return False
            Case PlatformID.Unix
                Return False
        End Select

        Return False
    End Function

End Class
End Namespace
