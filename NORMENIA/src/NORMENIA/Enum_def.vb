Namespace NORMENIA
    ''' <summary>
    ''' Names and formats used by the automatic deletion of old reports (Frm_NORMENIA.ArchiveTimer.vb), which
    ''' imports this module.
    ''' </summary>
    Public Module Enum_def
        ''' <summary>Format of the start dates stored as text; it sorts like the dates themselves.</summary>
        Public Const cdateTimeFormat As String = "yyyy-MM-dd HH:mm:ss"
        ''' <summary>Feature source of the reports (the project template holds it).</summary>
        Public Const cTablNameSignalement As String = "Signalement"
        ''' <summary>Start date column of a report.</summary>
        Public Const cstartdate As String = "startdate"

        Public NotInheritable Class eMessageErr
            Public Const cSaveInFeatureBaseFail As String = "L'enregistrement dans la base de données cartographique a échoué."
        End Class
    End Module
End Namespace
