' Holds the form's shared state and its lifetime handling: three selection map actions, the
' current work and operator values, counters, a zip component, a timer, and the brushes, pen and
' font used for drawing. The constructor applies the culture setting before it builds the
' controls. Dispose releases the components container and then the base form.
Imports System.ServiceModel.Description
Imports System.Data.SQLite
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Schema
Imports ESRI.ArcGIS.Mobile.FeatureSets
Imports System.Threading

Namespace NORMENIA
''' <summary>
''' Partial class of Frm_NORMENIA with class variables, map actions, constructor and dispose
''' </summary>
''' <remarks></remarks>
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "VARIABLES"

    ''' <summary>
    ''' All three selection map actions are built with the same selection type and geometric
    ''' relationship. WithEvents lets handlers attach to their events by name.
    ''' </summary>
    Private WithEvents _deleteWaypointMapAction As New SelectionMapAction With {.SelectionType = CType(2, SelectionType), .GeometricRelationship = CType(1, GeometricRelationshipType)}
    Private WithEvents _deleteLineMapAction As New SelectionMapAction With {.SelectionType = CType(2, SelectionType), .GeometricRelationship = CType(1, GeometricRelationshipType)}
    Private WithEvents _changeTransfertPointStatusMapAction As New SelectionMapAction With {.SelectionType = CType(2, SelectionType), .GeometricRelationship = CType(1, GeometricRelationshipType)}

    ''' <summary>
    ''' These start as empty strings rather than Nothing.
    ''' </summary>
    Private _currentWork As String = ""
    Private _currentOperator As String = ""
    Private _cameraEnabled As Boolean = False
    Private _brightness As Integer = 25

    Private _rotationPoints As New ArrayList
    ''' <summary>
    ''' A field initializer runs when the form is constructed, before the constructor body, so this
    ''' window lookup happens once per form instance.
    ''' </summary>
    Private _windowHandle As Integer = FindWindow(Support.ResourceStrings.GetString(78138), "")
    Private _archiveCounter As Integer = 0

    Private WithEvents _zip As C1.C1Zip.C1ZipFile = New C1.C1Zip.C1ZipFile

    Private _radioSendCount As Integer = 0
    Private _receivedLocationCount As Integer = 0

    Private WithEvents _timerTransfertIP As New System.Windows.Forms.Timer

    Private _ftpSending As Boolean = False
    ''' <summary>
    ''' The fill brush and the outline pen share the same red (200, 0, 0). All these drawing objects
    ''' are created once and reused.
    ''' </summary>
    Private _fillBrush As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(200, 0, 0))
    Private _lightGrayBrush As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(230, 230, 230))
    Private _outlinePen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(200, 0, 0))
    Private _badgeFont = New System.Drawing.Font(Support.ResourceStrings.GetString(49894), 10)


#End Region

#Region "INIT"

    Public Sub New()
        ' This runs before InitializeComponent, so the culture setting is already in place when
        ' the designer-built controls are created.
        Support.SystemHelper.ApplyCultureSetting()

        InitializeComponent()

    End Sub

#End Region

#Region "DISPOSE"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose, not when disposing is False.
            If disposing AndAlso Not _components Is Nothing Then
                _components.Dispose()
            End If
        Finally
            ' Because this call sits in Finally, the base form is disposed even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
End Namespace
