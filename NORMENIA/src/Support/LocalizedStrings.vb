' Exposes localized user-interface messages as shared read-only properties, each returning one
' string from a single ResourceManager that is created on first use. Every property getter goes
' through the ResourceManager property, so the first string read builds the manager and later
' reads reuse it from a shared field. The lookup culture comes from a second shared field set
' through Culture; while that field is Nothing, the manager uses the current thread's
' CurrentUICulture. Most resource keys, and the manager's base name, are fetched from
' ResourceStrings.GetString by integer index, while the last two properties pass literal key
' names.
Option Strict On
Option Explicit On

Namespace Support

    '''<summary>
    '''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class LocalizedStrings

        ''' <summary>
        ''' Cached manager shared by every property. It stays Nothing until the ResourceManager
        ''' getter first runs, and that same instance is then reused by every later read.
        ''' </summary>
        Private Shared resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' Culture passed to every GetString call. Left at Nothing, it makes the manager use the
        ''' calling thread's CurrentUICulture. Because the field is shared, one value assigned here
        ''' overrides the UI culture for lookups made on all threads.
        ''' </summary>
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        ''' <summary>
        ''' Every member is shared, so no instance is needed to read strings. The constructor has no
        ''' body and sets no state.
        ''' </summary>
        Friend Sub New()
        End Sub

        '''<summary>
        '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                ' Only the first read pays for building the manager. Each later read finds the
                ' field set and returns it directly.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    ' The base name comes from ResourceStrings.GetString(1), and resources are
                    ' searched in the assembly that defines LocalizedStrings plus its satellite
                    ' assemblies. The constructor does not check that such resources exist. A
                    ' wrong base name surfaces later as a MissingManifestResourceException from
                    ' GetString, once no neutral resources can be found.
                    Dim b As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(ResourceStrings.GetString(1), GetType(LocalizedStrings).Assembly)
                    ' The field is assigned only after construction succeeds. A throwing
                    ' constructor therefore leaves it Nothing, and the next read tries again.
                    resourceMan = b
                End If
                ' Returns the shared field rather than the local, so all callers get the same
                ' manager once it is set.
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
        '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                ' Returns only what was last assigned, or Nothing. It does not report the thread
                ' culture that lookups actually use while the field is Nothing.
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                ' Stored without validation, and assigning Nothing restores per-thread
                ' CurrentUICulture lookups. Strings are not cached here, so the change applies to
                ' every property read that follows. Example: with fr-CA assigned, a lookup tries
                ' fr-CA resources, then fr, then the neutral resources in the main assembly.
                resourceCulture = value
            End Set
        End Property

        ''' <summary>
        ''' Every property below follows this pattern: fetch the key name from ResourceStrings by a
        ''' fixed index, then ask the shared manager for that key in resourceCulture. Nothing is
        ''' cached, so each read repeats both steps. When the key is absent from the whole culture
        ''' fallback chain, GetString returns Nothing instead of throwing.
        ''' </summary>
        Friend Shared ReadOnly Property _Error() As String
            Get
                ' Each property uses its own index. Changing the number silently points the
                ' property at a different resource entry, with no compile-time check that the key
                ' exists.
                Return ResourceManager.GetString(ResourceStrings.GetString(40), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ajouterElementListe() As String
            Get
                ' The stored text is returned as is, with no trimming, formatting or substitution.
                ' Any placeholder handling is left to the caller.
                Return ResourceManager.GetString(ResourceStrings.GetString(51), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AucunePositionGPSImpossibleDAjouterLePanier() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(90), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Bloc() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(177), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CapturePolygonOff() As String
            Get
                ' Paired with CapturePolygonOn below. The two properties read different indices,
                ' so each text must exist in the resources on its own.
                Return ResourceManager.GetString(ResourceStrings.GetString(186), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CapturePolygonOn() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(221), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property capturePolylineOff() As String
            Get
                ' Identifier casing differs from its CapturePolylineOn partner, but that has no
                ' effect. The lookup depends only on the index, not on the property name.
                Return ResourceManager.GetString(ResourceStrings.GetString(254), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CapturePolylineOn() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(291), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property choisirFichierGPXShp() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(326), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property choisirFichierImporter() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(367), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property choisirProjet() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(412), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Connecter() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(439), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Continuer() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(458), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Contracteur() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(477), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property creationNouveauProjet() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(500), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Deletetrack() As String
            Get
                ' Property names here mix languages and casing. Renaming any indexed property
                ' needs no matching change in the resources, since the key comes from
                ' ResourceStrings.
                Return ResourceManager.GetString(ResourceStrings.GetString(543), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Destination() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(566), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property devezOuvrirProjet() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(589), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Disconnected() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(624), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property entrerNomNouveauProjet() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(649), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property erreur() As String
            Get
                ' Distinct from _Error: the two properties read different indices and therefore
                ' different entries, even if their texts happen to match.
                Return ResourceManager.GetString(ResourceStrings.GetString(694), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property erreurExportation() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(707), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property erreurImportation() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(742), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property erreurTelechargementProjet() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(777), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Essence() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(830), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property fichierGPXVide() As String
            Get
                ' If the selected culture lacks this entry, lookup moves to parent cultures and
                ' then the neutral set. The result is Nothing only when all of them lack it.
                Return ResourceManager.GetString(ResourceStrings.GetString(845), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property fichierNormeniaInvalide() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(874), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property freq() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(917), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property gpsInactif() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(926), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property gpxShpFilter() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(947), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImpossibleDeContinuer() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(972), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property impossibleObtenirListeServices() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1015), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property impossibleRemplacerFichier() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1076), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LaProjectionDuProjet0NEstPasLaMêmeQueLesDonnéesImportées1() As String
            Get
                ' Returned unformatted, like every other property. If the stored text carries
                ' placeholders, filling them is the caller's job.
                Return ResourceManager.GetString(ResourceStrings.GetString(1129), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LeTotalDesPourcentagesDoitDonner100() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1244), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property nonDefini() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1315), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property nouveauNomProjet() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1334), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Opérateur() As String
            Get
                ' Reads are independent of one another. Calling this before or after any other
                ' property changes nothing, except that the very first call creates the manager.
                Return ResourceManager.GetString(ResourceStrings.GetString(1367), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property operationTerminee() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1386), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ouvrirGPS() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1421), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ouvrirProjetAvantImportation() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1440), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PanierTotalPourcentage() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1497), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Produit() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1542), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property projectionCoucheDifferenteProjet() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1557), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property projetExisteDeja() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1622), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property projetMemeNomEntrerAutreNom() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1655), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property projetMemeNonExisteNouveauNomRenommer() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1710), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property repertoireContientDejaCouches() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1785), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property repertoireSortieIntrouvable() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1844), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Secteur() As String
            Get
                ' resourceCulture is read at the moment of each call. Text read before a Culture
                ' change keeps the old language, so callers holding the string must read the
                ' property again to get the new one.
                Return ResourceManager.GetString(ResourceStrings.GetString(1899), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property selectionnerEmplacementNORMENIA() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1914), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property supprimerElement() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(1973), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property telechargementListeServices() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2006), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property telechargementProjet() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2061), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property unWaypointSupprime() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2102), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VousDevezAvoirUnePositionGPSPourAjouterUnPanier() As String
            Get
                ' The GPS-related messages here and at AucunePositionGPSImpossibleDAjouterLePanier
                ' are separate entries. Editing one text leaves the other unchanged.
                Return ResourceManager.GetString(ResourceStrings.GetString(2139), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VousDevezSpécifierLaDestination() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2234), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VousDevezSpécifierLePourcentage() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2297), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VousDevezSpécifierLeProduit() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2360), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VousDevezSpécifierLEssence() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2415), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VousDevezSpécifierLeVolumeDuPanier() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2468), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property waypointsSupprimes() As String
            Get
                ' Indices rise in declaration order through this property and the two that follow.
                ' The ordering has no run-time effect; only each property's own number matters.
                Return ResourceManager.GetString(ResourceStrings.GetString(2537), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WifiDispo() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.GetString(2574), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WifiNonDispo() As String
            Get
                ' This is the last property whose key comes from ResourceStrings. The two below
                ' name their keys directly.
                Return ResourceManager.GetString(ResourceStrings.GetString(2593), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property deviceNonTrouve() As String
            Get
                ' Unlike the properties above, the key is a literal that matches the property
                ' name. The resource entry must carry exactly this name, and renaming either side
                ' requires renaming the other. Unless IgnoreCase is changed on the shared manager,
                ' the match is case-sensitive.
                Return ResourceManager.GetString("deviceNonTrouve", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property errorDeTransmission() As String
            Get
                ' Also a literal key, and ResourceStrings is not consulted. The mixed English and
                ' French spelling must match the resource entry character for character, or the
                ' getter returns Nothing.
                Return ResourceManager.GetString("errorDeTransmission", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
