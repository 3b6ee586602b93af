' Lets the user pick or enter a description for a waypoint at a given map coordinate. The caller
' sets the coordinate and, optionally, a list of existing waypoints before showing the form. Load
' fills the combo from that list or from the semicolon-separated WptsDef setting, and shows the
' position in degrees, minutes and seconds. The add and delete buttons rewrite WptsDef and save
' settings at once. After closing, the caller reads Cancel and Value; Ajouter also stores the
' combo text as LastDescript for the next opening.
Imports ESRI.ArcGIS.Mobile.Geometries
Imports Support

Namespace NORMENIA
Public Class FrmSetWaypoint

  ''' <summary>
  ''' Becomes True only when the cancel button closes the form.
  ''' </summary>
  Private _cancel As Boolean = False
  Public ReadOnly Property Cancel() As Boolean
    Get
      Return _cancel
    End Get
  End Property
  Friend _coordinate As ESRI.ArcGIS.Mobile.Geometries.Coordinate
  ''' <summary>
  ''' When set, its items replace the saved descriptions in the combo.
  ''' </summary>
  Friend _waypoints As ArrayList
  Private _Value As String
  Public ReadOnly Property Value() As Object
    Get
      Return _Value
    End Get
  End Property

  Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
    _cancel = True
    Close()
  End Sub

  Private Sub SetWaypoint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim Desc As String = SettingsModule.Settings.WptsDef
    Dim arr() As String = Split(Desc, ";")
    cboType.Items.Clear()
    If _waypoints Is Nothing Then
      For Each s As String In arr
        cboType.Items.Add(s)
      Next
      cboType.SelectedIndex = 0
    Else
      For i As Integer = 0 To _waypoints.Count - 1
        cboType.Items.Add(_waypoints(i).ToString)
      Next
      ' Selects the last waypoint, but the LastDescript assignment below then replaces the
      ' displayed text.
      cboType.SelectedIndex = _waypoints.Count - 1
    End If

    'Coord
    LabPosi.Text = MapToCoord(_coordinate)
    cboType.Text = SettingsModule.Settings.LastDescript
  End Sub

  Private Function MapToCoord(ByVal pt As Coordinate) As String
    Try
      ' With no spatial reference or a zero factory code, the position label is left blank.
      If SystemHelper.DefaultSpatialRef Is Nothing Then
        Return ""
      Else
        If SystemHelper.DefaultSpatialRef.FactoryCode = 0 Then
          Return ""
        End If
      End If
      ' Pt du GPS
      Dim ptmap As New List(Of Coordinate)
      ptmap.Add(pt)
      Dim retSch As IList(Of String) = SystemHelper.DefaultSpatialRef.ToDegreeMinuteSecond(3, ptmap)
      If retSch.Count > 0 Then
        If retSch.Count > 0 Then
          Dim vSplit As String() = Split(retSch.Item(0), " ")
          If vSplit.Length > 5 Then
            ' Puts a comma between the first three and the next three space-separated parts, so
            ' the tokens "a b c d e f" give "a b c,d e f".
            Return (vSplit(0) & " " & vSplit(1) & " " & vSplit(2) & "," & vSplit(3) & " " & vSplit(4) & " " & vSplit(5))
          End If
        End If
      Else
        Return ""
      End If
    Catch ex As Exception
      Return ""
    End Try
  End Function

  Private Sub btnAjouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAjouter.Click
    ' Value takes the selected item, while LastDescript keeps the typed text, and the two can
    ' differ.
    _Value = cboType.SelectedItem.ToString
    SettingsModule.Settings.LastDescript = cboType.Text
    SettingsModule.Settings.Save()
    Close()
  End Sub

  Private Sub ButAddElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAddElement.Click
    Try
      Dim sValue As String
      sValue = InputBox(LocalizedStrings.ajouterElementListe, LocalizedStrings.ajouterElementListe, "")
      If sValue.Trim <> "" Then
        Dim al As New ArrayList
        Dim Desc As String = SettingsModule.Settings.WptsDef
        Dim arr() As String = Split(Desc, ";")
        For Each s As String In arr
          al.Add(s)
        Next
        'Verif element not EXIST
        Select Case al.IndexOf(sValue)
          Case -1 'NEED add element
            Desc = Desc & ";" & sValue
            SettingsModule.Settings.WptsDef = Desc
            SettingsModule.Settings.Save()
            cboType.Items.Clear()
            ' Rebuilds the combo from the saved string, so waypoint items passed in by the caller
            ' are replaced.
            arr = Split(Desc, ";")
            For Each s As String In arr
              cboType.Items.Add(s)
            Next
            cboType.Text = sValue  'Select New description
        End Select
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub ButDelelement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelelement.Click
    ' Deletion is allowed only while more than one entry remains, so the combo is never emptied
    ' this way.
    If cboType.Items.Count > 1 Then
      If MsgBox(LocalizedStrings.supprimerElement & cboType.Text, MsgBoxStyle.YesNo, "") = vbYes Then
        'Save
        Dim Desc As String = SettingsModule.Settings.WptsDef
        Dim arr() As String = Split(Desc, ";")
        Dim al As New ArrayList
        For Each s As String In arr
          al.Add(s)
        Next
        ' Removes the saved entry matching the combo text; nothing is removed if it is not saved.
        al.Remove(cboType.Text)
        cboType.Items.Remove(cboType.Text)
        If cboType.Items.Count > 0 Then cboType.SelectedIndex = 0
        ' Rejoins the remaining entries with semicolons, so "A;B;C" without "B" gives "A;C".
        Desc = ""
        For i As Integer = 0 To al.Count - 1
          If i < al.Count - 1 Then
            Desc += al(i) + ";"
          Else
            Desc += al(i)
          End If
        Next
        SettingsModule.Settings.WptsDef = Desc
        SettingsModule.Settings.Save()
      End If
    End If

  End Sub
End Class
End Namespace
