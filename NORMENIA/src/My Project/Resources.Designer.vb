Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's own strings (My Project/Resources.resx). Images are in Support.Resources2.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The culture of the look-ups: the thread's UI culture until one is set (uscSatView's designer
        ''' reads it to build its fonts).
        ''' </summary>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return If(resourceCulture, Global.System.Globalization.CultureInfo.CurrentUICulture)
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AjoutNomMachine() As String
            Get
                Return ResourceManager.GetString("AjoutNomMachine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClavierNumeriqueEXE() As String
            Get
                Return ResourceManager.GetString("ClavierNumeriqueEXE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CritIdentifier() As String
            Get
                Return ResourceManager.GetString("CritIdentifier", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CritSaisisseur() As String
            Get
                Return ResourceManager.GetString("CritSaisisseur", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteMachine() As String
            Get
                Return ResourceManager.GetString("DeleteMachine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteMachine_En() As String
            Get
                Return ResourceManager.GetString("DeleteMachine_En", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error_() As String
            Get
                Return ResourceManager.GetString("Error_", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Infos() As String
            Get
                Return ResourceManager.GetString("Infos", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MachineList() As String
            Get
                Return ResourceManager.GetString("MachineList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenListMachine() As String
            Get
                Return ResourceManager.GetString("OpenListMachine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveDone() As String
            Get
                Return ResourceManager.GetString("SaveDone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveDone_En() As String
            Get
                Return ResourceManager.GetString("SaveDone_En", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveListMachine() As String
            Get
                Return ResourceManager.GetString("SaveListMachine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_ActionOuvrir() As String
            Get
                Return ResourceManager.GetString("Str_ActionOuvrir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_AdditionAfterExe() As String
            Get
                Return ResourceManager.GetString("Str_AdditionAfterExe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_CoatingPTnAME() As String
            Get
                Return ResourceManager.GetString("Str_CoatingPTnAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_Color() As String
            Get
                Return ResourceManager.GetString("Str_Color", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_FichierArchiveGpsVALVOBEX() As String
            Get
                Return ResourceManager.GetString("Str_FichierArchiveGpsVALVOBEX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_FichierTraceGoogleEarth() As String
            Get
                Return ResourceManager.GetString("Str_FichierTraceGoogleEarth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_LastOpen() As String
            Get
                Return ResourceManager.GetString("Str_LastOpen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_LoggerVALVOBEXExe() As String
            Get
                Return ResourceManager.GetString("Str_LoggerVALVOBEXExe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_OsVerion() As String
            Get
                Return ResourceManager.GetString("Str_OsVerion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_dateEn_us() As String
            Get
                Return ResourceManager.GetString("Str_dateEn_us", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property axeRoutes() As String
            Get
                Return ResourceManager.GetString("axeRoutes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cacheNePeutEtrenull() As String
            Get
                Return ResourceManager.GetString("cacheNePeutEtrenull", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property clavierNumeriqueNonLance() As String
            Get
                Return ResourceManager.GetString("clavierNumeriqueNonLance", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property clavierNumeriqueNonLanceEN() As String
            Get
                Return ResourceManager.GetString("clavierNumeriqueNonLanceEN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property critCoordX() As String
            Get
                Return ResourceManager.GetString("critCoordX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property critCoordY() As String
            Get
                Return ResourceManager.GetString("critCoordY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property criteria_horodatage() As String
            Get
                Return ResourceManager.GetString("criteria_horodatage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property erreurEnregistrementPM() As String
            Get
                Return ResourceManager.GetString("erreurEnregistrementPM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property erreurEnregistrementPMEN() As String
            Get
                Return ResourceManager.GetString("erreurEnregistrementPMEN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property erreurEnregistrementPMSQLEN() As String
            Get
                Return ResourceManager.GetString("erreurEnregistrementPMSQLEN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property erreurRepertoireSortieIntrouvable() As String
            Get
                Return ResourceManager.GetString("erreurRepertoireSortieIntrouvable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property erreurRepertoireSortieIntrouvableEN() As String
            Get
                Return ResourceManager.GetString("erreurRepertoireSortieIntrouvableEN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fichierDetruit() As String
            Get
                Return ResourceManager.GetString("fichierDetruit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property fichierSQLite() As String
            Get
                Return ResourceManager.GetString("fichierSQLite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property gsfAxeRoutier() As String
            Get
                Return ResourceManager.GetString("gsfAxeRoutier", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property gsfMeasures() As String
            Get
                Return ResourceManager.GetString("gsfMeasures", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property gsfSondages() As String
            Get
                Return ResourceManager.GetString("gsfSondages", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property importRéussi() As String
            Get
                Return ResourceManager.GetString("importRéussi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property importRéussiEN() As String
            Get
                Return ResourceManager.GetString("importRéussiEN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property mesuresPoints() As String
            Get
                Return ResourceManager.GetString("mesuresPoints", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pointMesuresEnregistre() As String
            Get
                Return ResourceManager.GetString("pointMesuresEnregistre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pointMesuresEnregistreEN() As String
            Get
                Return ResourceManager.GetString("pointMesuresEnregistreEN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pointMesuresEnregistreSQLEN() As String
            Get
                Return ResourceManager.GetString("pointMesuresEnregistreSQLEN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property transfertRéussi() As String
            Get
                Return ResourceManager.GetString("transfertRéussi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property transfertRéussiEN() As String
            Get
                Return ResourceManager.GetString("transfertRéussiEN", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
