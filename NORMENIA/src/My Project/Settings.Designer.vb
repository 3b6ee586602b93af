Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's settings (user scope, saved by Save). Folder settings left empty are set on load to
    ''' folders under the user's local application data, created when missing (see MySettings.vb).
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property AddDoubPBut() As Boolean
            Get
                Return CType(Me("AddDoubPBut"), Boolean)
            End Get
            Set(value As Boolean)
                Me("AddDoubPBut") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property addShortC() As Boolean
            Get
                Return CType(Me("addShortC"), Boolean)
            End Get
            Set(value As Boolean)
                Me("addShortC") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property AddSuiviCarte() As Boolean
            Get
                Return CType(Me("AddSuiviCarte"), Boolean)
            End Get
            Set(value As Boolean)
                Me("AddSuiviCarte") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property AddTracetoMap() As Boolean
            Get
                Return CType(Me("AddTracetoMap"), Boolean)
            End Get
            Set(value As Boolean)
                Me("AddTracetoMap") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property arcgisOnlineID() As String
            Get
                Return CType(Me("arcgisOnlineID"), String)
            End Get
            Set(value As String)
                Me("arcgisOnlineID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property arcgisOnlinePassword() As String
            Get
                Return CType(Me("arcgisOnlinePassword"), String)
            End Get
            Set(value As String)
                Me("arcgisOnlinePassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property arcgisOnlineUser() As String
            Get
                Return CType(Me("arcgisOnlineUser"), String)
            End Get
            Set(value As String)
                Me("arcgisOnlineUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ArchDir() As String
            Get
                Return CType(Me("ArchDir"), String)
            End Get
            Set(value As String)
                Me("ArchDir") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ArchiveWPTS() As Boolean
            Get
                Return CType(Me("ArchiveWPTS"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ArchiveWPTS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property AutoDeletetrack() As Boolean
            Get
                Return CType(Me("AutoDeletetrack"), Boolean)
            End Get
            Set(value As Boolean)
                Me("AutoDeletetrack") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property baudradio() As String
            Get
                Return CType(Me("baudradio"), String)
            End Get
            Set(value As String)
                Me("baudradio") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("4800")>
        Public Property baudrate() As String
            Get
                Return CType(Me("baudrate"), String)
            End Get
            Set(value As String)
                Me("baudrate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property BigWaypoint() As Boolean
            Get
                Return CType(Me("BigWaypoint"), Boolean)
            End Get
            Set(value As Boolean)
                Me("BigWaypoint") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property BluetoothSensorPort() As String
            Get
                Return CType(Me("BluetoothSensorPort"), String)
            End Get
            Set(value As String)
                Me("BluetoothSensorPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("20")>
        Public Property Buffer1() As Integer
            Get
                Return CType(Me("Buffer1"), Integer)
            End Get
            Set(value As Integer)
                Me("Buffer1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("40")>
        Public Property buffer2() As Integer
            Get
                Return CType(Me("buffer2"), Integer)
            End Get
            Set(value As Integer)
                Me("buffer2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("60")>
        Public Property Buffer3() As Integer
            Get
                Return CType(Me("Buffer3"), Integer)
            End Get
            Set(value As Integer)
                Me("Buffer3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property bufferOnByDefault() As Boolean
            Get
                Return CType(Me("bufferOnByDefault"), Boolean)
            End Get
            Set(value As Boolean)
                Me("bufferOnByDefault") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property cachePath() As String
            Get
                Return CType(Me("cachePath"), String)
            End Get
            Set(value As String)
                Me("cachePath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property CameraUse() As Integer
            Get
                Return CType(Me("CameraUse"), Integer)
            End Get
            Set(value As Integer)
                Me("CameraUse") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("12")>
        Public Property CaractereAff() As Integer
            Get
                Return CType(Me("CaractereAff"), Integer)
            End Get
            Set(value As Integer)
                Me("CaractereAff") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property CollectData() As Boolean
            Get
                Return CType(Me("CollectData"), Boolean)
            End Get
            Set(value As Boolean)
                Me("CollectData") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property ComGPSInterne() As Integer
            Get
                Return CType(Me("ComGPSInterne"), Integer)
            End Get
            Set(value As Integer)
                Me("ComGPSInterne") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ComTransferMach() As String
            Get
                Return CType(Me("ComTransferMach"), String)
            End Get
            Set(value As String)
                Me("ComTransferMach") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property dataExportFolder() As String
            Get
                Return CType(Me("dataExportFolder"), String)
            End Get
            Set(value As String)
                Me("dataExportFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("ARCHIVE")>
        Public Property dataExportType() As String
            Get
                Return CType(Me("dataExportType"), String)
            End Get
            Set(value As String)
                Me("dataExportType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("2026-12-15")>
        Public Property Date_Version() As String
            Get
                Return CType(Me("Date_Version"), String)
            End Get
            Set(value As String)
                Me("Date_Version") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("2000-01-01")>
        Public Property DateStatH() As Date
            Get
                Return CType(Me("DateStatH"), Date)
            End Get
            Set(value As Date)
                Me("DateStatH") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("20")>
        Public Property defaultBufferSize() As Integer
            Get
                Return CType(Me("defaultBufferSize"), Integer)
            End Get
            Set(value As Integer)
                Me("defaultBufferSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property defaultProject() As String
            Get
                Return CType(Me("defaultProject"), String)
            End Get
            Set(value As String)
                Me("defaultProject") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property defaultProjection() As String
            Get
                Return CType(Me("defaultProjection"), String)
            End Get
            Set(value As String)
                Me("defaultProjection") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DelLineAuto() As Boolean
            Get
                Return CType(Me("DelLineAuto"), Boolean)
            End Get
            Set(value As Boolean)
                Me("DelLineAuto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DetectObstacle() As Boolean
            Get
                Return CType(Me("DetectObstacle"), Boolean)
            End Get
            Set(value As Boolean)
                Me("DetectObstacle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DirMicroSD() As String
            Get
                Return CType(Me("DirMicroSD"), String)
            End Get
            Set(value As String)
                Me("DirMicroSD") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Wifi")>
        Public Property DirWifi() As String
            Get
                Return CType(Me("DirWifi"), String)
            End Get
            Set(value As String)
                Me("DirWifi") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5")>
        Public Property DistanceEntre2P() As Double
            Get
                Return CType(Me("DistanceEntre2P"), Double)
            End Get
            Set(value As Double)
                Me("DistanceEntre2P") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property downloadedProjectsFolder() As String
            Get
                Return CType(Me("downloadedProjectsFolder"), String)
            End Get
            Set(value As String)
                Me("downloadedProjectsFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property dxfPath() As String
            Get
                Return CType(Me("dxfPath"), String)
            End Get
            Set(value As String)
                Me("dxfPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ExpHeadData() As Boolean
            Get
                Return CType(Me("ExpHeadData"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ExpHeadData") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("ExportWifi")>
        Public Property Exportwifi() As String
            Get
                Return CType(Me("Exportwifi"), String)
            End Get
            Set(value As String)
                Me("Exportwifi") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property FieldProximite() As String
            Get
                Return CType(Me("FieldProximite"), String)
            End Get
            Set(value As String)
                Me("FieldProximite") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5")>
        Public Property FreqAbat() As String
            Get
                Return CType(Me("FreqAbat"), String)
            End Get
            Set(value As String)
                Me("FreqAbat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("3")>
        Public Property FreqBeep() As String
            Get
                Return CType(Me("FreqBeep"), String)
            End Get
            Set(value As String)
                Me("FreqBeep") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("3")>
        Public Property FreqRotation() As Integer
            Get
                Return CType(Me("FreqRotation"), Integer)
            End Get
            Set(value As Integer)
                Me("FreqRotation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("12")>
        Public Property FreqSendFTP() As String
            Get
                Return CType(Me("FreqSendFTP"), String)
            End Get
            Set(value As String)
                Me("FreqSendFTP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5")>
        Public Property FreqTrans() As String
            Get
                Return CType(Me("FreqTrans"), String)
            End Get
            Set(value As String)
                Me("FreqTrans") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5")>
        Public Property Frequence() As String
            Get
                Return CType(Me("Frequence"), String)
            End Get
            Set(value As String)
                Me("Frequence") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property FtpAuto() As Boolean
            Get
                Return CType(Me("FtpAuto"), Boolean)
            End Get
            Set(value As Boolean)
                Me("FtpAuto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("/")>
        Public Property ftpDirectory() As String
            Get
                Return CType(Me("ftpDirectory"), String)
            End Get
            Set(value As String)
                Me("ftpDirectory") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("localhost")>
        Public Property ftpHost() As String
            Get
                Return CType(Me("ftpHost"), String)
            End Get
            Set(value As String)
                Me("ftpHost") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property FTPInfo_Client() As String
            Get
                Return CType(Me("FTPInfo_Client"), String)
            End Get
            Set(value As String)
                Me("FTPInfo_Client") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ftpPassword() As String
            Get
                Return CType(Me("ftpPassword"), String)
            End Get
            Set(value As String)
                Me("ftpPassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("21")>
        Public Property ftpPort() As Integer
            Get
                Return CType(Me("ftpPort"), Integer)
            End Get
            Set(value As Integer)
                Me("ftpPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ftpUser() As String
            Get
                Return CType(Me("ftpUser"), String)
            End Get
            Set(value As String)
                Me("ftpUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("35")>
        Public Property gpsArrowSize() As Integer
            Get
                Return CType(Me("gpsArrowSize"), Integer)
            End Get
            Set(value As Integer)
                Me("gpsArrowSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property GPSAutoSearch() As Boolean
            Get
                Return CType(Me("GPSAutoSearch"), Boolean)
            End Get
            Set(value As Boolean)
                Me("GPSAutoSearch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("10")>
        Public Property gpsPointSize() As Integer
            Get
                Return CType(Me("gpsPointSize"), Integer)
            End Get
            Set(value As Integer)
                Me("gpsPointSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property gpsShowTrail() As Boolean
            Get
                Return CType(Me("gpsShowTrail"), Boolean)
            End Get
            Set(value As Boolean)
                Me("gpsShowTrail") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("500")>
        Public Property gpsTrailMaxLength() As Integer
            Get
                Return CType(Me("gpsTrailMaxLength"), Integer)
            End Get
            Set(value As Integer)
                Me("gpsTrailMaxLength") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5")>
        Public Property gpsTrailPointsDistance() As Integer
            Get
                Return CType(Me("gpsTrailPointsDistance"), Integer)
            End Get
            Set(value As Integer)
                Me("gpsTrailPointsDistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property IdMAchine() As String
            Get
                Return CType(Me("IdMAchine"), String)
            End Get
            Set(value As String)
                Me("IdMAchine") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ImgOnTop() As Boolean
            Get
                Return CType(Me("ImgOnTop"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ImgOnTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("10")>
        Public Property imgopacity() As Integer
            Get
                Return CType(Me("imgopacity"), Integer)
            End Get
            Set(value As Integer)
                Me("imgopacity") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("ImportWifi")>
        Public Property ImportWifi() As String
            Get
                Return CType(Me("ImportWifi"), String)
            End Get
            Set(value As String)
                Me("ImportWifi") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property InclusionList() As String
            Get
                Return CType(Me("InclusionList"), String)
            End Get
            Set(value As String)
                Me("InclusionList") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property IngorerInterneGPS() As Boolean
            Get
                Return CType(Me("IngorerInterneGPS"), Boolean)
            End Get
            Set(value As Boolean)
                Me("IngorerInterneGPS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property IpTransferSleep() As Integer
            Get
                Return CType(Me("IpTransferSleep"), Integer)
            End Get
            Set(value As Integer)
                Me("IpTransferSleep") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property IpTransferTcp() As Boolean
            Get
                Return CType(Me("IpTransferTcp"), Boolean)
            End Get
            Set(value As Boolean)
                Me("IpTransferTcp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property JourneArchivage() As Integer
            Get
                Return CType(Me("JourneArchivage"), Integer)
            End Get
            Set(value As Integer)
                Me("JourneArchivage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LaDevName() As String
            Get
                Return CType(Me("LaDevName"), String)
            End Get
            Set(value As String)
                Me("LaDevName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("320")>
        Public Property LargeurCamView() As Integer
            Get
                Return CType(Me("LargeurCamView"), Integer)
            End Get
            Set(value As Integer)
                Me("LargeurCamView") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastColor() As String
            Get
                Return CType(Me("LastColor"), String)
            End Get
            Set(value As String)
                Me("LastColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastDescript() As String
            Get
                Return CType(Me("LastDescript"), String)
            End Get
            Set(value As String)
                Me("LastDescript") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("-1")>
        Public Property lastDevice() As Long
            Get
                Return CType(Me("lastDevice"), Long)
            End Get
            Set(value As Long)
                Me("lastDevice") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastOpen() As String
            Get
                Return CType(Me("LastOpen"), String)
            End Get
            Set(value As String)
                Me("LastOpen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("2000-01-01")>
        Public Property LastSendFTP() As Date
            Get
                Return CType(Me("LastSendFTP"), Date)
            End Get
            Set(value As Date)
                Me("LastSendFTP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ListeDeMAchine() As String
            Get
                Return CType(Me("ListeDeMAchine"), String)
            End Get
            Set(value As String)
                Me("ListeDeMAchine") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LogMateDbAse() As String
            Get
                Return CType(Me("LogMateDbAse"), String)
            End Get
            Set(value As String)
                Me("LogMateDbAse") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("10")>
        Public Property machineRadius() As Double
            Get
                Return CType(Me("machineRadius"), Double)
            End Get
            Set(value As Double)
                Me("machineRadius") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ModeFullScreen() As Boolean
            Get
                Return CType(Me("ModeFullScreen"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ModeFullScreen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property MsfTransReusi() As Boolean
            Get
                Return CType(Me("MsfTransReusi"), Boolean)
            End Get
            Set(value As Boolean)
                Me("MsfTransReusi") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property NbJourWifi() As Integer
            Get
                Return CType(Me("NbJourWifi"), Integer)
            End Get
            Set(value As Integer)
                Me("NbJourWifi") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5000")>
        Public Property NbLineToDel() As Integer
            Get
                Return CType(Me("NbLineToDel"), Integer)
            End Get
            Set(value As Integer)
                Me("NbLineToDel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("4")>
        Public Property nbWeekDel() As Integer
            Get
                Return CType(Me("nbWeekDel"), Integer)
            End Get
            Set(value As Integer)
                Me("nbWeekDel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property NoAbbateuse() As String
            Get
                Return CType(Me("NoAbbateuse"), String)
            End Get
            Set(value As String)
                Me("NoAbbateuse") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("NORMENIA")>
        Public Property NORMENIA_Version() As String
            Get
                Return CType(Me("NORMENIA_Version"), String)
            End Get
            Set(value As String)
                Me("NORMENIA_Version") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property NoSerie() As String
            Get
                Return CType(Me("NoSerie"), String)
            End Get
            Set(value As String)
                Me("NoSerie") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property NoTransporteur() As String
            Get
                Return CType(Me("NoTransporteur"), String)
            End Get
            Set(value As String)
                Me("NoTransporteur") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property OpeNormal() As Boolean
            Get
                Return CType(Me("OpeNormal"), Boolean)
            End Get
            Set(value As Boolean)
                Me("OpeNormal") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property OpeOnMap() As Boolean
            Get
                Return CType(Me("OpeOnMap"), Boolean)
            End Get
            Set(value As Boolean)
                Me("OpeOnMap") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property OpeOnTitle() As Boolean
            Get
                Return CType(Me("OpeOnTitle"), Boolean)
            End Get
            Set(value As Boolean)
                Me("OpeOnTitle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Operateur() As String
            Get
                Return CType(Me("Operateur"), String)
            End Get
            Set(value As String)
                Me("Operateur") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property OperateurEnCours() As String
            Get
                Return CType(Me("OperateurEnCours"), String)
            End Get
            Set(value As String)
                Me("OperateurEnCours") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property PanierBasketVolume() As Integer
            Get
                Return CType(Me("PanierBasketVolume"), Integer)
            End Get
            Set(value As Integer)
                Me("PanierBasketVolume") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PanierBlockNumber() As String
            Get
                Return CType(Me("PanierBlockNumber"), String)
            End Get
            Set(value As String)
                Me("PanierBlockNumber") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PanierContractor() As String
            Get
                Return CType(Me("PanierContractor"), String)
            End Get
            Set(value As String)
                Me("PanierContractor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PanierSector() As String
            Get
                Return CType(Me("PanierSector"), String)
            End Get
            Set(value As String)
                Me("PanierSector") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PathProjet() As String
            Get
                Return CType(Me("PathProjet"), String)
            End Get
            Set(value As String)
                Me("PathProjet") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PolygonDef() As String
            Get
                Return CType(Me("PolygonDef"), String)
            End Get
            Set(value As String)
                Me("PolygonDef") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property PolylineDef() As String
            Get
                Return CType(Me("PolylineDef"), String)
            End Get
            Set(value As String)
                Me("PolylineDef") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property port() As String
            Get
                Return CType(Me("port"), String)
            End Get
            Set(value As String)
                Me("port") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("NORMENIA")>
        Public Property ProjectsRepshortcut() As String
            Get
                Return CType(Me("ProjectsRepshortcut"), String)
            End Get
            Set(value As String)
                Me("ProjectsRepshortcut") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("20")>
        Public Property ProximityDistance() As Double
            Get
                Return CType(Me("ProximityDistance"), Double)
            End Get
            Set(value As Double)
                Me("ProximityDistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Aqua")>
        Public Property ProximityHighlightColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ProximityHighlightColor"), Global.System.Drawing.Color)
            End Get
            Set(value As Global.System.Drawing.Color)
                Me("ProximityHighlightColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("2")>
        Public Property proximityLineBufferMultiplier() As Integer
            Get
                Return CType(Me("proximityLineBufferMultiplier"), Integer)
            End Get
            Set(value As Integer)
                Me("proximityLineBufferMultiplier") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ProximityList() As String
            Get
                Return CType(Me("ProximityList"), String)
            End Get
            Set(value As String)
                Me("ProximityList") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property proximityShowBuffer() As Boolean
            Get
                Return CType(Me("proximityShowBuffer"), Boolean)
            End Get
            Set(value As Boolean)
                Me("proximityShowBuffer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property RadioManuel() As Boolean
            Get
                Return CType(Me("RadioManuel"), Boolean)
            End Get
            Set(value As Boolean)
                Me("RadioManuel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>
        Public Property RadioTransferIp() As String
            Get
                Return CType(Me("RadioTransferIp"), String)
            End Get
            Set(value As String)
                Me("RadioTransferIp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5000")>
        Public Property RadioTransferPort() As Integer
            Get
                Return CType(Me("RadioTransferPort"), Integer)
            End Get
            Set(value As Integer)
                Me("RadioTransferPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("2")>
        Public Property rapportScarifiageBufferSize() As Double
            Get
                Return CType(Me("rapportScarifiageBufferSize"), Double)
            End Get
            Set(value As Double)
                Me("rapportScarifiageBufferSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property rapportScarifiageStartDate() As Long
            Get
                Return CType(Me("rapportScarifiageStartDate"), Long)
            End Get
            Set(value As Long)
                Me("rapportScarifiageStartDate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property ReceiveData() As Boolean
            Get
                Return CType(Me("ReceiveData"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ReceiveData") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property RenvaliaDbase() As String
            Get
                Return CType(Me("RenvaliaDbase"), String)
            End Get
            Set(value As String)
                Me("RenvaliaDbase") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property RenvaliaWorkDir() As String
            Get
                Return CType(Me("RenvaliaWorkDir"), String)
            End Get
            Set(value As String)
                Me("RenvaliaWorkDir") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property RotationAuto() As Boolean
            Get
                Return CType(Me("RotationAuto"), Boolean)
            End Get
            Set(value As Boolean)
                Me("RotationAuto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("14")>
        Public Property ScaleBarSize() As Integer
            Get
                Return CType(Me("ScaleBarSize"), Integer)
            End Get
            Set(value As Integer)
                Me("ScaleBarSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property SeeBrigthBut() As Boolean
            Get
                Return CType(Me("SeeBrigthBut"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SeeBrigthBut") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property SeeButConf() As Boolean
            Get
                Return CType(Me("SeeButConf"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SeeButConf") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SeeButPDF() As Boolean
            Get
                Return CType(Me("SeeButPDF"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SeeButPDF") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SeeButVL() As Boolean
            Get
                Return CType(Me("SeeButVL"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SeeButVL") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property SeeOpeBut() As Boolean
            Get
                Return CType(Me("SeeOpeBut"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SeeOpeBut") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SeeRapScarif() As Boolean
            Get
                Return CType(Me("SeeRapScarif"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SeeRapScarif") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SeeRotationBut() As Boolean
            Get
                Return CType(Me("SeeRotationBut"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SeeRotationBut") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SeeTracklogmsg() As Boolean
            Get
                Return CType(Me("SeeTracklogmsg"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SeeTracklogmsg") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SendallPoint() As Boolean
            Get
                Return CType(Me("SendallPoint"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SendallPoint") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SendByIP() As Boolean
            Get
                Return CType(Me("SendByIP"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SendByIP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SendByRadio() As Boolean
            Get
                Return CType(Me("SendByRadio"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SendByRadio") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property SendData() As Boolean
            Get
                Return CType(Me("SendData"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SendData") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SendWpts() As Boolean
            Get
                Return CType(Me("SendWpts"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SendWpts") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SettingPW() As String
            Get
                Return CType(Me("SettingPW"), String)
            End Get
            Set(value As String)
                Me("SettingPW") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SetToGPSTime() As Boolean
            Get
                Return CType(Me("SetToGPSTime"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SetToGPSTime") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ShowAngle() As Boolean
            Get
                Return CType(Me("ShowAngle"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ShowAngle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property ShowGoto() As Boolean
            Get
                Return CType(Me("ShowGoto"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ShowGoto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property ShowGPSBut() As Boolean
            Get
                Return CType(Me("ShowGPSBut"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ShowGPSBut") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property showMachineRadius() As Boolean
            Get
                Return CType(Me("showMachineRadius"), Boolean)
            End Get
            Set(value As Boolean)
                Me("showMachineRadius") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ShowOpeName() As Boolean
            Get
                Return CType(Me("ShowOpeName"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ShowOpeName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property showZoomcbo() As Boolean
            Get
                Return CType(Me("showZoomcbo"), Boolean)
            End Get
            Set(value As Boolean)
                Me("showZoomcbo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property StartIntGPS() As Boolean
            Get
                Return CType(Me("StartIntGPS"), Boolean)
            End Get
            Set(value As Boolean)
                Me("StartIntGPS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property StatFromHead() As Boolean
            Get
                Return CType(Me("StatFromHead"), Boolean)
            End Get
            Set(value As Boolean)
                Me("StatFromHead") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property StratGPSAuto() As Boolean
            Get
                Return CType(Me("StratGPSAuto"), Boolean)
            End Get
            Set(value As Boolean)
                Me("StratGPSAuto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5")>
        Public Property TailleSweep() As String
            Get
                Return CType(Me("TailleSweep"), String)
            End Get
            Set(value As String)
                Me("TailleSweep") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property TrackColor() As String
            Get
                Return CType(Me("TrackColor"), String)
            End Get
            Set(value As String)
                Me("TrackColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("3")>
        Public Property trailWidth() As Single
            Get
                Return CType(Me("trailWidth"), Single)
            End Get
            Set(value As Single)
                Me("trailWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property TransfertColor() As String
            Get
                Return CType(Me("TransfertColor"), String)
            End Get
            Set(value As String)
                Me("TransfertColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property Transportor() As Boolean
            Get
                Return CType(Me("Transportor"), Boolean)
            End Get
            Set(value As Boolean)
                Me("Transportor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Travaux() As String
            Get
                Return CType(Me("Travaux"), String)
            End Get
            Set(value As String)
                Me("Travaux") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property TravauxEncours() As String
            Get
                Return CType(Me("TravauxEncours"), String)
            End Get
            Set(value As String)
                Me("TravauxEncours") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UseAbat() As Boolean
            Get
                Return CType(Me("UseAbat"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseAbat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseAccelerometer() As Boolean
            Get
                Return CType(Me("UseAccelerometer"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseAccelerometer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseArchAuto() As Boolean
            Get
                Return CType(Me("UseArchAuto"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseArchAuto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseBeep() As Boolean
            Get
                Return CType(Me("UseBeep"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseBeep") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseBluetoothSensor() As Boolean
            Get
                Return CType(Me("UseBluetoothSensor"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseBluetoothSensor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseButID() As Boolean
            Get
                Return CType(Me("UseButID"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseButID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property Usechantier() As Boolean
            Get
                Return CType(Me("Usechantier"), Boolean)
            End Get
            Set(value As Boolean)
                Me("Usechantier") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UseFrench() As Boolean
            Get
                Return CType(Me("UseFrench"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseFrench") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseFTPTansfer() As Boolean
            Get
                Return CType(Me("UseFTPTansfer"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseFTPTansfer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseIdDeConfig() As Boolean
            Get
                Return CType(Me("UseIdDeConfig"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseIdDeConfig") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseListMachine() As Boolean
            Get
                Return CType(Me("UseListMachine"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseListMachine") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseLogMax() As Boolean
            Get
                Return CType(Me("UseLogMax"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseLogMax") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseMachTranfert() As Boolean
            Get
                Return CType(Me("UseMachTranfert"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseMachTranfert") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseMicroSD() As Boolean
            Get
                Return CType(Me("UseMicroSD"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseMicroSD") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UsePanier() As Boolean
            Get
                Return CType(Me("UsePanier"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UsePanier") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseRadioIpTransfer() As Boolean
            Get
                Return CType(Me("UseRadioIpTransfer"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseRadioIpTransfer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseRenvalia() As Boolean
            Get
                Return CType(Me("UseRenvalia"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseRenvalia") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseSecureFTP() As Boolean
            Get
                Return CType(Me("UseSecureFTP"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseSecureFTP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseSettingPassWord() As Boolean
            Get
                Return CType(Me("UseSettingPassWord"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseSettingPassWord") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseSweep() As Boolean
            Get
                Return CType(Me("UseSweep"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseSweep") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseTransp() As Boolean
            Get
                Return CType(Me("UseTransp"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseTransp") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseVirtualKB() As Boolean
            Get
                Return CType(Me("UseVirtualKB"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseVirtualKB") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseWaratha() As Boolean
            Get
                Return CType(Me("UseWaratha"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseWaratha") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property ViewButStop() As Boolean
            Get
                Return CType(Me("ViewButStop"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ViewButStop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property ViewTrackPoint() As Boolean
            Get
                Return CType(Me("ViewTrackPoint"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ViewTrackPoint") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property WaratahDbase() As String
            Get
                Return CType(Me("WaratahDbase"), String)
            End Get
            Set(value As String)
                Me("WaratahDbase") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property WelrilinEpand() As Boolean
            Get
                Return CType(Me("WelrilinEpand"), Boolean)
            End Get
            Set(value As Boolean)
                Me("WelrilinEpand") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("192.168.173.255")>
        Public Property WifiBroadcastAddress() As String
            Get
                Return CType(Me("WifiBroadcastAddress"), String)
            End Get
            Set(value As String)
                Me("WifiBroadcastAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("gsf1gsf2")>
        Public Property WifiNetworkKey() As String
            Get
                Return CType(Me("WifiNetworkKey"), String)
            End Get
            Set(value As String)
                Me("WifiNetworkKey") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property WinUpdate() As Boolean
            Get
                Return CType(Me("WinUpdate"), Boolean)
            End Get
            Set(value As Boolean)
                Me("WinUpdate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property WptsDef() As String
            Get
                Return CType(Me("WptsDef"), String)
            End Get
            Set(value As String)
                Me("WptsDef") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property XonXoff() As Boolean
            Get
                Return CType(Me("XonXoff"), Boolean)
            End Get
            Set(value As Boolean)
                Me("XonXoff") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ZoomFixe() As String
            Get
                Return CType(Me("ZoomFixe"), String)
            End Get
            Set(value As String)
                Me("ZoomFixe") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
