' Declares the form's controls as fields: a ribbon with pages, groups and bar items, its status
' bar and image sets, and a tree list with two columns.
Imports DevExpress.XtraTreeList.Nodes
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Threading
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Every field is WithEvents, so handlers in this partial class can bind with Handles clauses;
    ''' each field is Nothing until assigned.
    ''' </summary>
    Private WithEvents ribbonStatusBar As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Private WithEvents ribbonImageCollection As DevExpress.Utils.ImageCollection
    Private WithEvents ribbonImageCollectionLarge As DevExpress.Utils.ImageCollection
    Private WithEvents ribbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    ''' <summary>
    ''' What these four buttons do depends on the handlers bound to their ItemClick events, not on
    ''' their names.
    ''' </summary>
    Private WithEvents iAbout As DevExpress.XtraBars.BarButtonItem
    Private WithEvents iExpandAll As DevExpress.XtraBars.BarButtonItem
    Private WithEvents iCollapsAll As DevExpress.XtraBars.BarButtonItem
    Private WithEvents iExpandToLevel As DevExpress.XtraBars.BarButtonItem
    Private WithEvents rgbiSkins As DevExpress.XtraBars.RibbonGalleryBarItem
    Private WithEvents homeRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private WithEvents filterRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents levelRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents skinsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents exitRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents helpRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private WithEvents helpRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup


    ''' <summary>
    ''' Unlike the other fields, treeList is Public, so code outside Form1 with a reference to the
    ''' form can reach the tree and its nodes directly.
    ''' </summary>
    Public WithEvents treeList As DevExpress.XtraTreeList.TreeList
    Private WithEvents treeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents treeListColumn6 As DevExpress.XtraTreeList.Columns.TreeListColumn


#End Region


End Class
