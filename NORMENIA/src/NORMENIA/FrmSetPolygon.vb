' A dialog for choosing a polygon type and colour, where the list of types is kept as one
' semicolon-separated string in the application settings. On load, that string is split into the
' type combo. The add and delete buttons rebuild the string, write it back and save the settings,
' so the list persists between runs. The add button records the chosen colour and type text before
' closing; the handler wired to ButCancel sets the cancel flag and clears both, so callers should
' check Cancel before reading Couleur and Type.
Namespace NORMENIA
Public Class FrmSetPolygon
    Private _CancelClick As Boolean = False
    Private _Couleur As String
    Private _Type As String

    ReadOnly Property Cancel As Boolean
        Get
            Return _CancelClick
        End Get
    End Property

    ReadOnly Property Couleur As Object
        Get
            Return _Couleur
        End Get
    End Property

    ReadOnly Property Type As Object
        Get
            Return _Type
        End Get
    End Property


    Private Sub ButCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _CancelClick = True
        Me.Close()

    End Sub


    Private Sub FrmSetPolygon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim AListType As String = Support.SettingsModule.Settings.PolygonDef
        Dim data() As String = Split(AListType, ";")
        cboType.Items.Clear()
        For Each s In data
            Dim nb As Integer = cboType.Items.Add(s)
        Next
        ' Split always returns at least one element, even for an empty string, so index 0 exists
        ' in the type combo.
        cboType.SelectedIndex = 0
        cboCouleur.SelectedIndex = 0
    End Sub

    Private Sub btnAjouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAjouter.Click
        _Couleur = cboCouleur.Text
        _Type = cboType.Text
        Me.Close()
    End Sub

    Private Sub ButAddElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAddElement.Click
        Try
            Dim AddElement As String = InputBox(Support.LocalizedStrings.ajouterElementListe, Support.LocalizedStrings.ajouterElementListe, "")
            ' InputBox returns an empty string when the user cancels, so cancelling and entering
            ' only blanks both do nothing here.
            If AddElement.Trim <> "" Then
                Dim tabvalNIV As New ArrayList
                Dim AListType As String = Support.SettingsModule.Settings.PolygonDef
                Dim data() As String = Split(AListType, ";")
                For Each s In data
                    Dim rtn As Integer = tabvalNIV.Add(s)
                Next
                ' IndexOf matches whole entries and is case-sensitive: "Zone" is not added again,
                ' but "zone" is. The untrimmed text is what gets compared and stored.
                Dim idx2 As Integer = tabvalNIV.IndexOf(AddElement)
                If idx2 = -1 Then
                    ' For example, "A;B" plus "C" becomes "A;B;C".
                    AListType = AListType & ";" & AddElement
                    Support.SettingsModule.Settings.PolygonDef = AListType
                    Support.SettingsModule.Settings.Save()
                    cboType.Items.Clear()
                    data = Split(AListType, ";")
                    For Each s In data
                        cboType.Items.Add(s)
                    Next
                    cboType.Text = AddElement
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButDelelement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelelement.Click
        ' Deletion stops at one remaining type, so the stored list is never emptied.
        If cboType.Items.Count <= 1 Then
            Exit Sub
        End If
        ' confirmation
        Dim resr As MsgBoxResult = MsgBox(Support.LocalizedStrings.supprimerElement & cboType.Text, MsgBoxStyle.YesNo, "")
        If resr = MsgBoxResult.Yes Then
            Dim AListNiv As String = Support.SettingsModule.Settings.PolygonDef
            Dim data() As String = Split(AListNiv, ";")
            Dim tabvalNIV As New ArrayList
            For Each s In data
                Dim rtn As Integer = tabvalNIV.Add(s)
            Next
            ' This relies on the combo order matching the settings order, since both come from the
            ' same split. For "A;B;C" with B selected, index 1 is removed.
            tabvalNIV.RemoveAt(cboType.SelectedIndex)
            cboType.Items.Remove(cboType.Text)
            If cboType.Items.Count > 0 Then
                cboType.SelectedIndex = 0
            End If
            AListNiv = ""
            ' Rejoins the entries with no trailing separator: ["A","C"] becomes "A;C".
            For i As Integer = 0 To tabvalNIV.Count - 1
                If i < tabvalNIV.Count - 1 Then
                    AListNiv += tabvalNIV.Item(i) + ";"
                Else
                    AListNiv += tabvalNIV.Item(i)
                End If
            Next
            Support.SettingsModule.Settings.PolygonDef = AListNiv
            Support.SettingsModule.Settings.Save()
        End If
    End Sub

    Private Sub ButCancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        _CancelClick = True
        _Couleur = Nothing
        _Type = Nothing
        Me.Close()
    End Sub
End Class
End Namespace
