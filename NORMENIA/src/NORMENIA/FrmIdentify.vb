Namespace NORMENIA
''' <summary>
''' Lists the features found under a tap (see IdentifyMapAction): one line per feature on the
''' left, and the attributes of the selected feature, field by field, on the right.
''' </summary>
Public Class FrmIdentify

    ''' <summary>
    ''' One feature found: the name of its feature source and its column-name to value map.
    ''' </summary>
    Public Class IdentifyResult
        Dim _layerName As String
        Dim _attributes As Dictionary(Of String, Object)

        Public Sub New(ByVal layerName As String, ByVal attributes As Dictionary(Of String, Object))
            _layerName = layerName
            _attributes = attributes
        End Sub

        Public ReadOnly Property LayerName As String
            Get
                Return _layerName
            End Get
        End Property

        Public ReadOnly Property Attributes As Dictionary(Of String, Object)
            Get
                Return _attributes
            End Get
        End Property
    End Class

    Dim _results As List(Of IdentifyResult)

    Sub New(ByVal results As List(Of IdentifyResult))
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        _results = results
    End Sub

    Private Sub FrmIdentify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Features are numbered in the order found, e.g. "1 - Ruisseaux", "2 - Ruisseaux".
        For i As Integer = 0 To _results.Count - 1
            lstResults.Items.Add((i + 1).ToString & " - " & _results(i).LayerName)
        Next
        If lstResults.Items.Count > 0 Then lstResults.SelectedIndex = 0
    End Sub

    Private Sub lstResults_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstResults.SelectedIndexChanged
        lvAttributes.Items.Clear()
        If lstResults.SelectedIndex < 0 Then Exit Sub
        For Each attribute As KeyValuePair(Of String, Object) In _results(lstResults.SelectedIndex).Attributes
            ' A null or DBNull value shows as an empty cell.
            Dim valueText As String = ""
            If attribute.Value IsNot Nothing AndAlso Not IsDBNull(attribute.Value) Then valueText = attribute.Value.ToString
            lvAttributes.Items.Add(New ListViewItem(New String() {attribute.Key, valueText}))
        Next
    End Sub

    Private Sub btnFermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFermer.Click
        Me.Close()
    End Sub
End Class
End Namespace
