' Declares the designer-held part of the main ribbon form: its disposal logic, the controls it
' owns, and public fields that other parts of the form share as state. Dispose releases the
' designer's component container and then hands off to the ribbon base class. The WithEvents
' fields cover two timers, ribbon buttons and edit items with their repository editors, tree-list
' columns, a left-hand panel of plan and actual labels, and a per-day duration grid, so handlers
' elsewhere in the partial class can attach with Handles. The public fields at the end hold the
' connection choice, paths, a filter index and flags that coordinate filling and timing.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.IO
Imports System.Threading
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors.Repository
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is always disposed, even if releasing the component
        ' container throws.
        Try
            ' Managed components are released only on an explicit Dispose call (disposing True),
            ' not from a finalizer. The container can be Nothing when no designer component needed
            ' one, hence the check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base RibbonForm must run last so its own handles and child controls are freed
            ' after the designer components.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can touch controls
    ''' directly without marshalling.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Ribbon buttons like these are BarButtonItems; their click logic lives in handlers bound
    ''' through WithEvents elsewhere in the class.
    ''' </summary>
    Friend WithEvents iCompletedTasks As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iRuningTasks As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iExit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iTasksWithoutTimes As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iAllTimes As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iParentTimes As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iLevel As DevExpress.XtraBars.BarEditItem
    ''' <summary>
    ''' Repository items are editor templates, not controls; bar edit items and tree-list columns
    ''' reference them to decide how a value is edited.
    ''' </summary>
    Friend WithEvents RepositoryItemSpinEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents iDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iSaveRestart As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iWorktime As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iFunctions As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents iTasksWithTimes As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents iHelp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController
    Friend WithEvents iSaveExit As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Ribbon page group containing the group and resource selectors declared just below.
    ''' </summary>
    Friend WithEvents iResGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents iGroup As DevExpress.XtraBars.BarEditItem
    ''' <summary>
    ''' Each combo box here is a repository editor, so its item list is kept on the repository item
    ''' rather than on the bar edit item that shows it.
    ''' </summary>
    Friend WithEvents ComboBox_Groups As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents iResource As DevExpress.XtraBars.BarEditItem
    Friend WithEvents ComboBox_Resources As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents iRestart As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' The numeric suffixes on the TreeListColumn fields come from the designer and don't reflect
    ''' any ordering of the columns.
    ''' </summary>
    Friend WithEvents TreeListColumn12 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents RepositoryItemDateEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Friend WithEvents TreeListColumn7 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn14 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents TreeListColumn13 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents TreeListColumn8 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn18 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn9 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents RepositoryItemMemoExEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMemoExEdit
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn10 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn11 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn5 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn17 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents TreeListColumn15 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn21 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn19 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn20 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn22 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn23 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents RepositoryItemImageComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents TreeListColumn24 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn25 As DevExpress.XtraTreeList.Columns.TreeListColumn
    ''' <summary>
    ''' Standard WinForms panel hosting the plan/actual summary labels and the per-day duration grid
    ''' declared after it.
    ''' </summary>
    Friend WithEvents Container_Left As System.Windows.Forms.Panel
    ''' <summary>
    ''' These LabelControls display values, while the plain Labels further down (Lbl_Begin, Lbl_End
    ''' and the rest) act as captions for them.
    ''' </summary>
    Friend WithEvents Tbx_Completed_Perc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Tbx_Work_Act As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Tbx_End_Act As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Tbx_Begin_Act As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Tbx_Work_Plan As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Tbx_End_Plan As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Tbx_Begin_Plan As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Lbl_LstDurationPerDay As System.Windows.Forms.Label
    Friend WithEvents Btn_FilterDurationPerDay As System.Windows.Forms.Button
    ''' <summary>
    ''' Grid with four text columns (date, begin, end, duration); Btn_FilterDurationPerDay sits
    ''' beside it as a separate button.
    ''' </summary>
    Friend WithEvents Lst_DurationPerDay As System.Windows.Forms.DataGridView
    Friend WithEvents Col_Date As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Begin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_End As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Duration As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lbl_Complet As System.Windows.Forms.Label
    Friend WithEvents Lbl_Act As System.Windows.Forms.Label
    Friend WithEvents Lbl_Plan As System.Windows.Forms.Label
    Friend WithEvents Lbl_Work As System.Windows.Forms.Label
    Friend WithEvents Lbl_End As System.Windows.Forms.Label
    Friend WithEvents Lbl_Begin As System.Windows.Forms.Label
    ''' <summary>
    ''' Central controller for bar and docking appearance shared by the ribbon items above.
    ''' </summary>
    Friend WithEvents BarAndDockingController1 As DevExpress.XtraBars.BarAndDockingController

    ''' <summary>
    ''' Like every Integer field, this starts at 0 until a routine assigns it.
    ''' </summary>
    Public retCode As Integer                           ' Code of result of functions
    ''' <summary>
    ''' These three constants are the only values declared here for ConnType; nothing in this file
    ''' limits ConnType to them.
    ''' </summary>
    Public Const X_CONN_SQL As Integer = 1              ' Konstante für Connection Microsoft SQL Server
    Public Const X_CONN_JET As Integer = 2              ' Konstante für Connection Jet (Microsoft Access)
    Public Const X_CONN_MYSQL As Integer = 3              ' Konstante für Connection Oracle MySQL
    ''' <summary>
    ''' Single allows fractional scale factors, while HiDPI is a separate flag.
    ''' </summary>
    Public ScreenScale As Single                        ' Scaling factor for highDpi screensizes
    Public HiDPI As Boolean                             ' indicates a HighDPI screen (scale factor 2)
    ''' <summary>
    ''' Public so other parts of the form can set it before updating the grid and clear it
    ''' afterwards.
    ''' </summary>
    Public Skip_Filter_DurationPerDay As Boolean        ' Flag für Filter erst nach User-Update aktivieren
    Public TimerIsRunning As Boolean                    ' Indikator für Timeraktivität während update
    ''' <summary>
    ''' Declared with Dim at class level, so it is Private, the only non-public state field here,
    ''' and starts as False.
    ''' </summary>
    Dim SettingsPerformed As Boolean                    ' true if parameters are read from registry and empty tables were created
    ''' <summary>
    ''' An Integer index that starts at 0, so the first filter is the default until it is assigned.
    ''' </summary>
    Public iFilter As Integer                           ' index an aktivem TreeListFilter
    Public ColUnderMouse As Integer                     ' Column-Id im PopupMenu
    Public SolreRelPath As String                          ' Registry Verzeichnis
    Public Data_Path As String                          ' Data-Directory
    Public Profile_Path_local As String                 ' für Profiles ("C:\Dokumente und Einstellungen\<user>\Anwendungsdaten\DorviLin\Profiles\" bei XP)
    ''' <summary>
    ''' How this string is interpreted depends on ConnType.
    ''' </summary>
    Public DBName As String                             ' Name of Database-File or Catalog (if SQL or MySQL) 
    Public ConnType As Integer                          ' Connection-Type (see X_CONN_xxx)
    Public StoreFilename As String                      ' Filename to save in Restart
    ''' <summary>
    ''' Holds the last row key passed to ShowFloatTime; comparing against it lets repeated calls for
    ''' the same row be told apart.
    ''' </summary>
    Public sRow1_last As String                         ' last Row which ShowFloatTime was called
    ''' <summary>
    ''' Starts False; being Public, any part of the form can test it to avoid reacting to events
    ''' raised while the tree is being filled.
    ''' </summary>
    Public TreeList_Fill_Performing As Boolean          ' Flag zur Kontrolle einer laufenden Abbildung der Tasks

End Class
