' Sets up the main ribbon form at construction: applies a default skin and reads the screen DPI
' scale, builds the designer controls, fills the ribbon skin gallery, then caches the tree list's
' column positions in ColIDs before handing off to Main. The constructor's call order matters,
' since the gallery and the column lookups need the controls that InitializeComponent creates.
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports System.ComponentModel
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports Microsoft.Win32
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraBars.Helpers
Imports DevExpress.Skins
Imports static_vars_and_procedures_Module


Partial Public Class Form1
    Inherits RibbonForm

#Region "Designer"
    Private WithEvents treeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn16 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents ImageCollection1 As ImageCollection
    Private WithEvents ImageCollection2 As ImageCollection
    Private WithEvents ImageCollectionNote32 As ImageCollection
    Private WithEvents ImageCollectionNote16 As ImageCollection
#End Region

    Public Connection As New OleDb.OleDbConnection
    Friend Res As New Resource
    Friend ColIDs As New STR_COLUMN_IDS
    Private Filters As New STR_FILTER
    ''' <summary>
    ''' RegRoot and RegRootShort name the same registry path; the long form includes the hive for
    ''' Registry.GetValue-style calls, and the short form is a subkey path relative to
    ''' HKEY_CURRENT_USER.
    ''' </summary>
    Property RegRoot As String = "HKEY_CURRENT_USER\Software\evvelin\A-Plan2016\"
    Property RegRootShort As String = "Software\evvelin\A-Plan2016\"
    ''' <summary>
    ''' Field initializers run when the form instance is created, so this holds the moment the form
    ''' was constructed.
    ''' </summary>
    Property AppStartTime As Date = Now()
    Property ValuesToStore As Boolean = False
    Property LightGreen2 As Color = Color.FromArgb(192, 255, 192)
    Dim ResourceGroups As New List(Of ResourceGroup)
    Dim Resources As New List(Of Resource)


    ''' <summary>
    ''' InitSkins runs before InitializeComponent so the skin is already active when the controls
    ''' are built.
    ''' </summary>
    Public Sub New()
        InitSkins()
        InitializeComponent()
        InitSkinGallery()
        InitTreeListControl()
    End Sub

    Sub InitSkins()
        UserLookAndFeel.Default.SetSkinStyle("DevExpress Style")
        ' AppliedDPI is divided by the 96 DPI baseline, so 144 gives a scale of 1.5; if the value
        ' is absent, the "96" default gives 1.
        ScreenScale = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Control Panel\Desktop\WindowMetrics", "AppliedDPI", "96") / 96
    End Sub

    Private Sub InitSkinGallery()
        ' This needs rgbiSkins, so it must run after InitializeComponent.
        SkinHelper.InitSkinGallery(rgbiSkins, True)
    End Sub

    Private Sub InitTreeListControl()
        ' Each field-name lookup is turned into an AbsoluteIndex, so later code can address cells
        ' by index; a renamed or missing column makes its lookup fail here, at startup.
        ColIDs.Name = treeList.Columns.Item("Name").AbsoluteIndex
        ColIDs.No = treeList.Columns.Item("No").AbsoluteIndex
        ColIDs.tBegin_act = treeList.Columns.Item("Begin_act").AbsoluteIndex
        ColIDs.tEnd_act = treeList.Columns.Item("End_act").AbsoluteIndex
        ColIDs.Work_act = treeList.Columns.Item("Work_act").AbsoluteIndex
        ColIDs.Note = treeList.Columns.Item("Note").AbsoluteIndex
        ColIDs.Capacity = treeList.Columns.Item("Capacity").AbsoluteIndex
        ColIDs.Duration_act = treeList.Columns.Item("Duration_act").AbsoluteIndex
        ColIDs.Ord_ID = treeList.Columns.Item("Ord_ID").AbsoluteIndex
        ColIDs.Pro_ID = treeList.Columns.Item("Pro_ID").AbsoluteIndex
        ColIDs.Vor_ID = treeList.Columns.Item("Vor_ID").AbsoluteIndex
        ColIDs.Dat_ID = treeList.Columns.Item("Dat_ID").AbsoluteIndex
        ColIDs.Time_ID = treeList.Columns.Item("Time_ID").AbsoluteIndex
        ColIDs.Times = treeList.Columns.Item("No_of_Times").AbsoluteIndex
        ColIDs.Level = treeList.Columns.Item("Level").AbsoluteIndex
        ColIDs.Completed = treeList.Columns.Item("Completed").AbsoluteIndex
        ColIDs.CompletedPercent = treeList.Columns.Item("CompletedPercent").AbsoluteIndex
        ColIDs.LastModification = treeList.Columns.Item("LastModification").AbsoluteIndex
        ColIDs.tBegin_pld = treeList.Columns.Item("Begin_pld").AbsoluteIndex
        ColIDs.tEnd_pld = treeList.Columns.Item("End_pld").AbsoluteIndex
        ColIDs.Work_pld = treeList.Columns.Item("Work_pld").AbsoluteIndex
        ColIDs.Work_act_div_pld = treeList.Columns.Item("Work_act_div_pld").AbsoluteIndex

        ColIDs.Worktime_Realtime = treeList.Columns.Item("Worktime_Realtime").AbsoluteIndex

        ColIDs.CompletedOld = treeList.Columns.Item("CompletedOld").AbsoluteIndex
        ColIDs.CompletedPercentOld = treeList.Columns.Item("CompletedPercentOld").AbsoluteIndex

        ' Main runs only after every column index in ColIDs has been filled in.
        Main()

    End Sub

End Class
