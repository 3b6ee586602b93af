Imports System.Data.SQLite

Namespace NORMENIA
    ''' <summary>
    ''' Names, formats and messages shared by the windows of the program.
    ''' </summary>
    Public Module modGeneral
        ''' <summary>On-screen keyboard started by FrmNewMap.</summary>
        Public Const CleWin8 As String = "osk.exe"

        ' Line endings and date formats (DeviceDateTime, SerialTransferSend).
        Public Const _LANGUAGEendline As String = vbCrLf
        Public Const _LANGUAGEdatetimestyle As String = "yyyy-MM-dd HH:mm:ss"
        Public Const _LANGUAGEdatetimestyleERROR As String = "Impossible de convertir l'heure du GPS en heure locale."

        ''' <summary>Photo folder of a project, appended to the project's path (FrmAddJPG).</summary>
        Public Const VarJpgDir As String = "\JPG"

        ''' <summary>Layers of a project; 3 is the layer of lines (FrmDelLineorPoint).</summary>
        Public ReadOnly All_Layer_Name As String() = {"wpts", "Waypoints", "Layer_Polygon", "Traces", "TR"}
        ''' <summary>Layers of the delete-line and transfer-status tools, and the title separator (Frm_NORMENIA.WaypointsAndOpenProject.vb).</summary>
        Public Const CircuitChar As String = "Traces"
        Public Const WaypointLayerName As String = "wpts"
        Public Const GSSV As String = " - "

        ' Columns of the work grid Grdtravaux (Frm_NORMENIA.WorksLog.vb); column 0 is the row header.
        Public Const HeadStart As Integer = 1
        Public Const HeaderEnd As Integer = 2
        Public Const Activit As Integer = 3
        Public Const [Operator] As Integer = 4
        Public Const Duree As Integer = 5
        Public Const DureeString As Integer = 6
        ' Columns of the table of photos to archive (Frm_NORMENIA.WorksLog.vb).
        Public Const FullPath As String = "FullPath"
        Public Const CreatDt As String = "CreatDt"

        ' Import of shapefiles and GPX files (FrmImportData): points and polygons go to
        ' colFSObjet, lines to colFSObjetShapeFile, and the type of the object to colTypeObjet.
        Public Const colFSObjet As String = "wpts"
        Public Const colFSObjetShapeFile As String = "Traces"
        Public Const colTypeObjet As String = "type"
        Public Const GeometryFS As String = "La géométrie de la couche de destination ne correspond pas au fichier : "
        Public Const GeometryShp As String = "The geometry of the destination layer does not match the file: "
        Public Const ChangerShp As String = vbCrLf & "Choisissez une autre couche. / Choose another layer."
        Public Const OperationTerminee As String = "Opération terminée."
        Public Const TerminerTransfert As String = "Terminez d'abord le transfert en cours."
        Public Const SelectionnezUnSeulFichier As String = "Sélectionnez un seul fichier."
        Public Const SelectOnlyOneFile As String = "Select only one file."
        Public Const SelectionnerFichier As String = "Sélectionnez un fichier."

        ' Copy of data between projects (FrmCopyDatatoProject).
        Public Const FiltreCarteGPKG As String = "Cartes GeoPackage (*.gpkg)|*.gpkg"
        Public Const GWaypoint As String = "Waypoints"
        Public Const GWaypointstart_project_and_end_project_are_the_same_ As String = "Le projet de départ et le projet d'arrivée sont les mêmes."
        Public Const GChangeProjectText As String = "Copier les données du projet "
        Public Const GChangeProjectText1 As String = " vers le projet "
        Public Const GProcessCopiedOK As String = "Copie terminée."
        Public Const GSelectProjectsToDelete As String = "Sélectionnez les projets à supprimer."
        Public Const GDeleteAllMediaOf As String = "Supprimer tous les fichiers des projets sélectionnés ?"
        Public Const GMessageImportMapOK As String = "La carte a été importée."
        Public Const GMessageImportMapOK_english As String = "The map was imported."
        Public Const GProject4UpdateNotFound As String = "Le projet à mettre à jour est introuvable."
        Public Const GFileNotexists As String = "Le fichier n'existe pas."
        Public Const GMessageDeleteAllshorCuts As String = "Supprimer tous les raccourcis de projets ?"
        Public Const GMessageDeleteAllshorCuts_EN As String = "Delete all project shortcuts?"

        ' Maps on a USB stick (FrmMapFromStick, FrmOpenMap).
        Public Const MSG106 As String = "Aucune clé USB n'a été trouvée."
        Public Const TIT044 As String = "Clé USB"
        Public Const MSG061 As String = "No USB stick was found."
        Public Const TIT026 As String = "USB stick"
        Public Const PasDeClePublier As String = "Aucune clé USB de publication n'a été trouvée."
        Public Const MessageImportProjectOK As String = "Le projet a été importé."
        ''' <summary>Shortcuts and logon task of the default project (FrmOpenMap).</summary>
        Public Const ShortCExtention As String = ".lnk"
        Public Const OpenAtLogonPrjName As String = "NORMENIA Open At Logon"
        ''' <summary>Folder skipped when looking for maps (FrmOpenMap).</summary>
        Public Const FolderToExclude As String = "$RECYCLE.BIN"
        ''' <summary>Column of the project names in GrdProjet (FrmOpenMap); column 2 holds the check.</summary>
        Public Const GrdPrjName As Integer = 1

        ''' <summary>Operators' time-clock database in the projects folder (FrmOperateur).</summary>
        Public Const ConstNomBDPointage As String = "Pointage.sqlite"

        ''' <summary>
        ''' True when a query failed because SQLite does not read the file as a database (not one,
        ''' or corrupt): the only failure after which FrmOperateur and QueryDataTable delete it.
        ''' </summary>
        Public Function IsUnreadableDatabase(ByVal ex As Exception) As Boolean
            Dim code As SQLiteErrorCode = If(TypeOf ex Is SQLiteException, CType(ex, SQLiteException).ResultCode, SQLiteErrorCode.Ok)
            Return code = SQLiteErrorCode.NotADb OrElse code = SQLiteErrorCode.Corrupt
        End Function

        ' Statistics of the head data (FrmStatHData).
        Public Const c_EcritBase_oleDB As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
        Public Const c_NomTableLogRef As String = "LogRef"
    End Module

    ''' <summary>End of an SQL statement in a batch.</summary>
    Public Module ComSQLite
        Public Const Endinstruct As String = ";"
    End Module

    Public Module ViewPoints
        ''' <summary>Database of the head data in the projects folder.</summary>
        Public Const TPDA_DB As String = "TPDA.db"
    End Module

    Public Module Champs
        ''' <summary>Font of the large buttons and date boxes.</summary>
        Public Const PoliceBoutons As String = "Microsoft Sans Serif"
    End Module

    ''' <summary>Where the projects are (FrmOpenMap).</summary>
    Public Module Logger
        Public ReadOnly Property PathLogger As String
            Get
                Return Support.SettingsModule.Settings.PathProjet
            End Get
        End Property
    End Module

    ' Copies of the machine database to a USB stick (FrmUSBStick), with their extension.
    Public Module Main_Tables
        Public Const c_NameDataBaseR2 As String = "Raider.db"
        Public Const c_RaiderDatabase As String = "_Raider_"
        Public Const c_Extensionbase As String = ".db"
        Public Const c_PWD As String = ""
    End Module

    Public Module Main_Tlsp
        Public Const c_FormatStandardDateExport As String = "yyyyMMdd_HHmmss"
    End Module

    Public Module Transfert
        Public Const c_UsbstickSauvegardes As String = "Sauvegardes"
    End Module

    ''' <summary>Sentences of the program by key (IdentifyMapAction).</summary>
    Public Module pintent
        Public Function getregionalsentence(ByVal key As String) As String
            Select Case key
                Case "STR208"
                    Return If(Support.SettingsModule.Settings.UseFrench, "Pas de données trouvées.", "No data found.")
                Case Else
                    Return key
            End Select
        End Function
    End Module
End Namespace
