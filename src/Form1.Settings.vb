' Prepares the time-tracking form at startup and sets its visible texts in the user's language.
' Init_Files_and_Settings builds a per-start temporary file from the registry profile path and the
' current time, and writes the database name and resource ID into it. It then resets two registry
' flags and disables master-only ribbon items. Next it restores window, filter, expanded-node,
' column and ribbon layouts from XML files in Profile_Path_local, with defaults where a file is
' missing. SetCaptions passes every caption, tooltip and hint through Tools.fTrans and reads the
' same Master registry value to mark those items' hints.
Imports APBaseClass
Imports APBaseControlLibrary

Imports DevExpress.XtraBars
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Imports DevExpress.Utils
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.LookAndFeel

Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls

Imports DevExpress.XtraTreeList.Nodes.Operations
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm


#Region "Settings u. Properties speichern / restore"

    ''' <summary>
    ''' Expects DBName, Res, RegRoot, Profile_Path_local and all controls to be set before the call.
    ''' TopVisibleNodeIndex_last changes only when the settings XML deserializes far enough to reach
    ''' that assignment, so the caller should set a fallback value before calling.
    ''' </summary>
    Private Sub Init_Files_and_Settings(ByRef TopVisibleNodeIndex_last As Integer)

        'Dateiname zum Speichern von temporären Daten mit User und Datum 
        Dim ProfilePath As Object = My.Computer.Registry.GetValue(RegRoot & "Files",
                                                                  "Profile_Path_local",
                                                                  "")

        ' Now.ToString follows the current culture, so every separator that could appear in it is
        ' stripped to get a valid file-name fragment. For example, "dd.MM.yyyy HH:mm:ss" becomes
        ' "ddMMyyyy_HHmmss".
        Dim datetimestr As String = Now.ToString
        datetimestr = datetimestr.Replace(" ", "_")
        datetimestr = datetimestr.Replace(":", "")
        datetimestr = datetimestr.Replace(".", "")
        datetimestr = datetimestr.Replace("\", "")
        datetimestr = datetimestr.Replace("/", "")
        ' The name is unique only to the second, so two starts in the same second share one file
        ' and the append mode below adds to it. ProfilePath comes from the registry as Object, and
        ' a missing value yields "", so the path then starts with "\".
        StoreFilename = ProfilePath & "\" & "$SolreRelTimeTracking_" & datetimestr

        ' Reads the default (unnamed) value of the App Path key; a missing value gives "".
        SolreRelPath = My.Computer.Registry.GetValue(RegRoot & "App Path",
                                                  "",
                                                  "")

        ' Letzten Prozess löschen, falls dieser nach einem Absturz gespeichert wurde
        My.Computer.Registry.SetValue(RegRoot + "TimeTracking", "Save", "0")

        ' Letzter Prozess war nur restart (zur Reaktivierung nach Absturz)
        My.Computer.Registry.SetValue(RegRoot + "TimeTracking", "SaveRestart", "0")


        ' Überprüfen, ob User Master ist ==> Wenn nicht, alle Aktionen außer öffnen und schließen deaktivieren
        Dim m As Object = My.Computer.Registry.GetValue(RegRoot + "TimeTracking", "Master", 0)
        ' A missing Master value defaults to 0 and disables the items, so only an explicit
        ' non-zero value grants master rights. Nothing here enables the items, so the master case
        ' keeps their designer state.
        If m = 0 Then
            iRestart.Enabled = False            ' Speichern und Programm neu starten mit neuen Zeiten
            iGroup.Enabled = False              ' Gruppe wechseln
            iResource.Enabled = False           ' Ressource wechseln
        End If

        ' Stays Nothing if the constructor below throws, because the empty Catch swallows the
        ' error.
        Dim u As System.IO.StreamWriter
        ' Append mode creates the file if it does not exist. Where it cannot be created (no
        ' profile folder, no right to write), the existence check below leads to the message.
        Try
            ' Opens in append mode with UTF-8, so text already in the file is kept and the new
            ' lines go after it.
            u = New System.IO.StreamWriter(StoreFilename,
                                           True,           ' True = Falls die Datei bereits existiert, wird angehängt
                                           System.Text.Encoding.UTF8)
        Catch
        End Try

        ' Aktuelle Zeile und DB in die Datei übertragen
        ' Wichtig, da nicht die angezeigte Ressource gesichert wird, wenn an anderer Ressource Änderungen gemacht wurden,
        '   die noch nicht gespeichert wurden
        ' (--> Aufruf dieses Programm bei Doppelklick --> Von Callref aktuelle Ressource übergeben in Datei schreiben)

        If My.Computer.FileSystem.GetFileInfo(StoreFilename).Exists Then
            ' The file format is two quoted lines: the database name first, then the resource ID.
            u.Write("""" & DBName & """" + vbNewLine)
            u.Write("""" & Res.ID_No & """" + vbNewLine)
            ' Close flushes the buffered text to disk, so the file is complete before anything
            ' else runs.
            u.Close()
        Else
            ' Wenn sich Datei weder anlegen noch öffnen lässt, kann das Programm nicht ausgeführt werden ==> Abbruch			
            MessageBoxEx.Show(Tools.fTrans("Fehler bei temporärer Datei"),
                              Tools.fTrans("Die Datei") + " '" + StoreFilename + "' " + Tools.fTrans("konnte nicht angelegt werden!"),
                              "",
                              MessageBoxButtons.OK, MessageBoxIcon.Error,
                              MessageBoxDefaultButton.Button1, 9999, "", False)
            ' Ends the process at once after the message, with exit code 0, so nothing further in
            ' the form runs.
            System.Environment.Exit(0)        ' Exit Prog
        End If

        ' Clears the detail fields before the saved filters below are replayed as clicks, so no
        ' stale values remain.
        Tbx_Begin_Plan.Text = ""            ' Beginn geplant
        Tbx_End_Plan.Text = ""              ' Ende geplant
        Tbx_Begin_Act.Text = ""             ' Beginn Ist
        Tbx_End_Act.Text = ""               ' Ende Ist
        Tbx_Completed_Perc.Text = ""        ' Erledigt in %
        Tbx_Work_Act.Text = ""              ' Aufwand
        Tbx_Work_Plan.Text = ""             ' Aufwand geplant

        ' ------------------------------------------------------------------
        ' Properties von letztem Mal laden, falls gespeichert
        ' ------------------------------------------------------------------
        Dim fn As String
        ' Profile_Path_local is a field and is separate from the ProfilePath value read from the
        ' registry above; all four layout files are looked up under this field.
        fn = Profile_Path_local + "\" + "TimeTrackingSettings.xml"
        If My.Computer.FileSystem.FileExists(fn) Then
            Try
                Dim tts As TimeTrackingProperties
                tts = New TimeTrackingProperties
                ' The serializer is built from the runtime type of a fresh instance. Deserialize
                ' returns Object, which is assigned late-bound to tts.
                Dim iniFileSer As New System.Xml.Serialization.XmlSerializer(tts.GetType)
                Using objStreamReader As New System.IO.StreamReader(fn)
                    ' Using closes the reader even if Deserialize throws. The empty Catch then
                    ' skips every restore step after the failing point, while the steps already
                    ' done stay applied.
                    tts = iniFileSer.Deserialize(objStreamReader)
                End Using

                'restore form sizes and position
                If tts.WindowState = FormWindowState.Maximized Then
                    ' When maximized, the saved bounds are ignored and the form keeps its designer
                    ' size for when it is restored.
                    Me.WindowState = FormWindowState.Maximized
                Else
                    ' Only the loaded copy is changed; a saved minimized state just leads into the
                    ' normal-window branch so the saved bounds are used.
                    If (tts.WindowState = FormWindowState.Minimized) Then
                        tts.WindowState = FormWindowState.Normal
                    End If
                    ' Zero or negative coordinates and sizes are skipped, so a missing or invalid
                    ' value keeps the designer default rather than moving the form off-screen.
                    If tts.Top > 0 Then Me.Top = tts.Top
                    If tts.Left > 0 Then Me.Left = tts.Left
                    If tts.Width > 0 Then Me.Width = tts.Width
                    If tts.Height > 0 Then Me.Height = tts.Height
                End If

                ' PerformClick runs the same handlers as a user click, so each saved true flag is
                ' replayed as one click. False flags cause no click and keep the item's startup
                ' state.
                If tts.Worktime Then iWorktime.PerformClick()
                If tts.AllTimes Then iAllTimes.PerformClick()

                If tts.TasksWithTimes Then iTasksWithTimes.PerformClick()
                If tts.TasksWithoutTimes Then iTasksWithoutTimes.PerformClick()
                ' Sets the level only when a positive value was saved. Expand-to-level is clicked
                ' every time, so the tree opens to whatever iLevel then holds.
                If tts.Level > 0 Then iLevel.EditValue = tts.Level
                iExpandToLevel.PerformClick()
                If tts.RunningTasks Then iRuningTasks.PerformClick()
                If tts.CompletedTasks Then iCompletedTasks.PerformClick()

                ' Top Node merken zum Anzeigen
                TopVisibleNodeIndex_last = tts.TopVisibleNodeIndex

            Catch
                ' JIC: Keine Fehlermeldung
            End Try

        Else
            ' Defaults with no settings file: tasks with and without times, expansion to the
            ' current level, and running tasks. Worktime, all times and completed tasks are not
            ' clicked.
            iTasksWithTimes.PerformClick()
            iTasksWithoutTimes.PerformClick()
            iExpandToLevel.PerformClick()
            iRuningTasks.PerformClick()
        End If


        ' ------------------------------------------------------------------
        ' Liste der geöffneten Nodes laden, falls gespeichert
        ' ------------------------------------------------------------------
        fn = Profile_Path_local + "\" + "TimeTrackingOpenTasks.xml"
        If My.Computer.FileSystem.FileExists(fn) Then
            Try
                ' The list of task IDs saved at the last close; read the same way as the settings,
                ' and any failure is swallowed.
                Dim idar As List(Of TaskID)
                idar = New List(Of TaskID)
                Dim iniFileSer As New System.Xml.Serialization.XmlSerializer(idar.GetType)
                Using objStreamReader As New System.IO.StreamReader(fn)
                    idar = iniFileSer.Deserialize(objStreamReader)
                End Using

                ' The IDs and the column indexes go to an operation that the tree's NodesIterator
                ' runs over its nodes, so restored expansion depends on the tree already being
                ' filled.
                Dim DoOperation1 As New RestoreExpandedTask(ColIDs, idar)
                treeList.NodesIterator.DoOperation(DoOperation1)
            Catch
            End Try
        End If

        ' ------------------------------------------------------------------
        ' ColumnLayout laden, falls gespeichert
        ' ------------------------------------------------------------------
        fn = Profile_Path_local + "\" + "TimeTrackingListLayout.xml"
        If My.Computer.FileSystem.FileExists(fn) Then
            ' The saved layout may hold widths from another screen or font, so the columns are
            ' corrected below.
            treeList.RestoreLayoutFromXml(fn)

            'Column breiten abhängig vom Formatinhalt setzen - vor allem die Datumsangaben -> Bestimmung der minmalen benötigten Breite
            Dim drawFont As Font = New Font(treeList.Font.Name, treeList.Font.Size, FontStyle.Bold)
            For Each col In treeList.Columns
                Dim index = col.AbsoluteIndex
                Dim minwidth As Integer
                ' Hier wieder mit Hardcoding, z. B. formatstring abhängig von index setzen --> Sonst keine Lösung gefunden
                If index = ColIDs.tBegin_act OrElse index = ColIDs.tEnd_act OrElse index = ColIDs.tBegin_pld OrElse index = ColIDs.tEnd_pld Then
                    ' Date-time columns are measured with a sample value in day.month.year
                    ' hour:minute form.
                    minwidth = System.Windows.Forms.TextRenderer.MeasureText("22.12.2022 22:22", drawFont).Width
                ElseIf index = ColIDs.Duration_act Then
                    minwidth = System.Windows.Forms.TextRenderer.MeasureText("222 22:22", drawFont).Width
                ElseIf index = ColIDs.Work_act OrElse index = ColIDs.Work_pld Then
                    minwidth = System.Windows.Forms.TextRenderer.MeasureText("22:22", drawFont).Width
                ElseIf index = ColIDs.CompletedPercent OrElse index = ColIDs.Capacity OrElse index = ColIDs.Work_act_div_pld Then
                    minwidth = System.Windows.Forms.TextRenderer.MeasureText("100,0 %", drawFont).Width
                ElseIf index = ColIDs.Worktime_Realtime OrElse index = ColIDs.Completed OrElse index = ColIDs.Note Then
                    ' For these columns the caption plus a space sets the width, because the
                    ' header is wider than the cell content.
                    minwidth = System.Windows.Forms.TextRenderer.MeasureText(col.Caption & " ", drawFont).Width
                Else
                    minwidth = 0
                End If


                ' A saved width is kept only within 80 % to 130 % of the measured width. Example:
                ' minwidth 100 keeps widths from 80 to 130, while 70 or 140 is reset to 100.
                ' Columns with minwidth 0 are never touched.
                If minwidth > 0 And (col.width < 0.8 * minwidth Or col.width > 1.3 * minwidth) Then
                    col.width = minwidth
                End If
            Next

        Else
            ' -------------------------------------------------------------
            ' Sonst durch Bildschirmauflösung erstellen
            ' -------------------------------------------------------------
            If HiDPI Then
                ' Only designer widths are scaled; a restored layout is left as saved. Example:
                ' ScreenScale 1.5 turns a width of 80 into 120.
                For Each col In treeList.Columns
                    col.width *= ScreenScale
                Next
            End If
        End If

        If HiDPI Then
            ' Switches the check editor to a user-defined check style on high-DPI screens.
            RepositoryItemCheckEdit1.CheckStyle = CheckStyles.UserDefined
        End If


        ' ------------------------------------------------------------------
        ' MenüLayout laden, falls gespeichert
        ' ------------------------------------------------------------------
        fn = Profile_Path_local + "\" + "TimeTrackingMenuLayout.xml"
        If My.Computer.FileSystem.FileExists(fn) Then
            ' Ribbon layout and quick-access toolbar are stored in separate files and restored
            ' independently. These calls are not inside a Try, so any exception they raise goes to
            ' the caller.
            ribbonControl.RestoreLayoutFromXml(fn)
        End If

        fn = Profile_Path_local + "\" + "TimeTrackingToolbar.xml"
        If My.Computer.FileSystem.FileExists(fn) Then
            ribbonControl.Toolbar.RestoreLayoutFromXml(fn)
        End If

        ' The per-day list has no saved layout, so its columns are scaled on every start, not only
        ' on HiDPI.
        For Each col In Lst_DurationPerDay.Columns
            col.width *= ScreenScale
        Next

        ' Runs after the layout restore, so a saved layout that hid the planned begin, end and
        ' work columns cannot hide them.
        Me.treeList.Columns.Item(ColIDs.tBegin_pld).Visible = True
        Me.treeList.Columns.Item(ColIDs.tEnd_pld).Visible = True
        Me.treeList.Columns.Item(ColIDs.Work_pld).Visible = True
    End Sub

#End Region

    ''' <summary>
    ''' Sets every visible text from its German source string through Tools.fTrans. Columns are
    ''' addressed by ColIDs index, so those indexes must match the tree's column order.
    ''' </summary>
    Public Sub SetCaptions()
        ' Value is also set to the translated text, so these combo items' stored values change
        ' with the language. Requires at least two items.
        RepositoryItemImageComboBox1.Items(0).Description = Tools.fTrans("Arb.-Zeit")
        RepositoryItemImageComboBox1.Items(0).Value = Tools.fTrans("Arb.-Zeit")
        RepositoryItemImageComboBox1.Items(1).Description = Tools.fTrans("Echtzeit")
        RepositoryItemImageComboBox1.Items(1).Value = Tools.fTrans("Echtzeit")

        treeList.Columns(ColIDs.Capacity).Caption = Tools.fTrans("Ausl.")
        ' Long tooltips are translated in two parts and joined with a line break, so each half is
        ' translated on its own.
        treeList.Columns(ColIDs.Capacity).ToolTip = Tools.fTrans("Prozentuale Auslastung, mit der der Vorgang") & vbNewLine & Tools.fTrans("von der Ressource bearbeitet wird.")
        treeList.Columns(ColIDs.Duration_act).Caption = Tools.fTrans("Dauer ist")
        treeList.Columns(ColIDs.Duration_act).ToolTip = Tools.fTrans("Dauer der Bearbeitung")
        treeList.Columns(ColIDs.Completed).Caption = Tools.fTrans("Erl.")
        treeList.Columns(ColIDs.Completed).ToolTip = Tools.fTrans("Vorgang erledigt ja/nein")
        treeList.Columns(ColIDs.CompletedPercent).Caption = Tools.fTrans("Erl. %")
        treeList.Columns(ColIDs.CompletedPercent).ToolTip = Tools.fTrans("Erledigungsumfang in Prozent (wird von A-Plan u. a. zur") & vbNewLine & Tools.fTrans("Berechnung des prognostizierten Endes verwendet)")
        treeList.Columns(ColIDs.Note).Caption = Tools.fTrans("Notiz")
        treeList.Columns(ColIDs.Note).ToolTip = Tools.fTrans("Notiz")
        treeList.Columns(ColIDs.tBegin_act).Caption = Tools.fTrans("Beginn ist")
        treeList.Columns(ColIDs.tBegin_act).ToolTip = Tools.fTrans("Beginn der Bearbeitung")
        treeList.Columns(ColIDs.tEnd_act).Caption = Tools.fTrans("Ende ist")
        treeList.Columns(ColIDs.tEnd_act).ToolTip = Tools.fTrans("Ende der Bearbeitung")
        treeList.Columns(ColIDs.Work_act).Caption = Tools.fTrans("Aufw. ist")
        treeList.Columns(ColIDs.Work_act).ToolTip = Tools.fTrans("Aufwand (tatsächlich Bearbeitungszeit unter") & vbNewLine & Tools.fTrans("Berücksichtigung von Arbeitszeiten und Auslastung)")
        treeList.Columns(ColIDs.Work_act_div_pld).Caption = Tools.fTrans("Aufw. ist/gepl")
        treeList.Columns(ColIDs.Work_act_div_pld).ToolTip = Tools.fTrans("Verhältnis zwischen bisher geleistetem und geplantem Aufwand")
        treeList.Columns(ColIDs.Worktime_Realtime).Caption = Tools.fTrans("Arb-/Echtzeit")
        treeList.Columns(ColIDs.Worktime_Realtime).ToolTip = Tools.fTrans("Berechnung von Ende bzw. Dauer in Echtzeit (Dauer = Ende - Beginn)") & vbNewLine & Tools.fTrans("oder unter Berücksichtigung arbeitsfreier Zeiten)")
        treeList.Columns(ColIDs.tBegin_pld).Caption = Tools.fTrans("Beginn gepl")
        treeList.Columns(ColIDs.tBegin_pld).ToolTip = Tools.fTrans("geplanter Beginn des Projektes / Vorgangs")
        treeList.Columns(ColIDs.tEnd_pld).Caption = Tools.fTrans("Ende gepl")
        treeList.Columns(ColIDs.tEnd_pld).ToolTip = Tools.fTrans("geplantes Ende des Projektes / Vorgangs")
        treeList.Columns(ColIDs.Work_pld).Caption = Tools.fTrans("Aufw. gepl")
        treeList.Columns(ColIDs.Work_pld).ToolTip = Tools.fTrans("geplanter Aufwand des Projektes / Vorgangs")

        Lbl_LstDurationPerDay.Text = Tools.fTrans("Dauer pro Tag")
        Lbl_Complet.Text = Tools.fTrans("Erledigt %")
        Lbl_Act.Text = Tools.fTrans("Ist")
        Lbl_Plan.Text = Tools.fTrans("Geplant")
        Lbl_Work.Text = Tools.fTrans("Aufwand")
        Lbl_End.Text = Tools.fTrans("Ende")
        Lbl_Begin.Text = Tools.fTrans("Beginn")
        Btn_FilterDurationPerDay.Text = Tools.fTrans("Filter ein")

        Col_Date.HeaderText = Tools.fTrans("Datum")
        Col_Begin.HeaderText = Tools.fTrans("Beginn")
        Col_End.HeaderText = Tools.fTrans("Ende")
        Col_Duration.HeaderText = Tools.fTrans("Dauer")

        ' Clears the tooltip titles so that only the body text set below is shown.
        Tbx_Begin_Plan.ToolTipTitle = ""
        Tbx_End_Plan.ToolTipTitle = ""
        Tbx_Begin_Act.ToolTipTitle = ""
        Tbx_End_Act.ToolTipTitle = ""
        Tbx_Completed_Perc.ToolTipTitle = ""
        Tbx_Work_Act.ToolTipTitle = ""
        Tbx_Work_Plan.ToolTipTitle = ""

        Tbx_Begin_Plan.ToolTip = Tools.fTrans("Geplanter Beginn des Vorgangs")
        Tbx_End_Plan.ToolTip = Tools.fTrans("Geplantes Ende des Vorgangs")
        Tbx_Begin_Act.ToolTip = Tools.fTrans("Ist-Beginn des Vorgangs")
        Tbx_End_Act.ToolTip = Tools.fTrans("Ist-Ende des Vorgangs")
        Tbx_Completed_Perc.ToolTip = Tools.fTrans("Erledigungsumfang des Vorgangs in Prozent")
        Tbx_Work_Act.ToolTip = Tools.fTrans("Ist-Aufwand des Vorgangs")
        Tbx_Work_Plan.ToolTip = Tools.fTrans("Geplanter Aufwand des Vorgangs")

        homeRibbonPage.Text = Tools.fTrans("Start")

        ' Reads the Master value again, with the same default of 0 as Init_Files_and_Settings, so
        ' the hints below match the items disabled there.
        Dim master As Object = My.Computer.Registry.GetValue(RegRoot + "TimeTracking", "Master", 0)

        iResGroup.Text = Tools.fTrans("Gruppe / Ressource")
        iGroup.Caption = Tools.fTrans("Gruppe")
        iGroup.Hint = Tools.fTrans("Gruppe, die die Ressource enthält, für die Zeiten eingegeben werden sollen.")
        ' Adds the master-only notice after a blank line to the hint of each item that
        ' Init_Files_and_Settings disables.
        If master = 0 Then iGroup.Hint = iGroup.Hint & vbNewLine & vbNewLine & Tools.fTrans("Nur mit 'Master'-Recht aktiv!")
        iResource.Caption = Tools.fTrans("Ressource")
        iResource.Hint = Tools.fTrans("Ressource, für die Zeiten eingegeben werden sollen.")
        If master = 0 Then iResource.Hint = iResource.Hint & vbNewLine & vbNewLine & Tools.fTrans("Nur mit 'Master'-Recht aktiv!")
        iRestart.Caption = Tools.fTrans("Speichern und mit neuer Ressource öffnen")
        iRestart.Hint = Tools.fTrans("Alle neuen und geänderten Daten in der A-Plan-Datenbank speichern und Zeiterfassung mit der eingestellten Ressource wieder öffnen")
        If master = 0 Then iRestart.Hint = iRestart.Hint & vbNewLine & vbNewLine & Tools.fTrans("Nur mit 'Master'-Recht aktiv!")

        iFunctions.Text = Tools.fTrans("Funktionen")
        ' The ampersand marks the access key, so each translation needs its own ampersand to keep
        ' a shortcut.
        iDelete.Caption = Tools.fTrans("&Löschen")
        iDelete.Hint = Tools.fTrans("Löschen aller markierter Zeilen")
        iWorktime.Caption = Tools.fTrans("&Arbeitszeit")
        iWorktime.Hint = Tools.fTrans("Berechnung von Ende bzw. Dauer in Echtzeit (Dauer = Ende - Beginn)") & vbNewLine & Tools.fTrans("oder unter Berücksichtigung arbeitsfreier Zeiten)")

        filterRibbonPageGroup.Text = Tools.fTrans("Filter")
        iCompletedTasks.Caption = Tools.fTrans("&Erledigte Vorgänge")
        iCompletedTasks.Hint = Tools.fTrans("Erledigte Vorgänge anzeigen")
        iRuningTasks.Caption = Tools.fTrans("&Laufende Vorgänge ")
        iRuningTasks.Hint = Tools.fTrans("Laufende Vorgänge anzeigen")
        iTasksWithTimes.Caption = Tools.fTrans("Vorgänge &mit Zeiten")
        iTasksWithTimes.Hint = Tools.fTrans("Vorgänge mit erfassten Zeiten anzeigen")
        iTasksWithoutTimes.Caption = Tools.fTrans("Vorgänge &ohne Zeiten")
        iTasksWithoutTimes.Hint = Tools.fTrans("Vorgänge ohne erfasste Zeiten anzeigen")
        iAllTimes.Caption = Tools.fTrans("&Alle Zeiten")
        iAllTimes.Hint = Tools.fTrans("Alle Zeiten unterhalb der Vorgänge anzeigen")
        iParentTimes.Caption = Tools.fTrans("&Übergeordnete Zeiten")
        iParentTimes.Hint = Tools.fTrans("Leere Zeilen zur Eingabe von Zeiten übergeordneter Vorgänge anzeigen")

        levelRibbonPageGroup.Text = Tools.fTrans("Ebenen")
        iExpandAll.Caption = Tools.fTrans("&Alle öffnen")
        iExpandAll.Hint = Tools.fTrans("Alle Ebenen öffnen")
        iCollapsAll.Caption = Tools.fTrans("Alle &schließen")
        iCollapsAll.Hint = Tools.fTrans("Alle Ebenen schließen")
        iExpandToLevel.Caption = Tools.fTrans("Öffnen &bis")
        iExpandToLevel.Hint = Tools.fTrans("Alle Ebenen bis zu einer bestimmten Ebene öffnen")
        iLevel.Caption = Tools.fTrans("&Ebene")
        iLevel.Hint = Tools.fTrans("Ebene, bis zu der die Vorgänge geöffnet werden sollen")

        rgbiSkins.Caption = Tools.fTrans("&Layout")
        skinsRibbonPageGroup.Text = Tools.fTrans("Layout")

        exitRibbonPageGroup.Text = Tools.fTrans("Schließen/Speichern")
        iSaveRestart.Caption = Tools.fTrans("Speichern und &neu Öffnen")
        iSaveRestart.Hint = Tools.fTrans("Alle neuen und geänderten Daten in der A-Plan-Datenbank speichern und Zeiterfassung wieder öffnen")
        iSaveExit.Caption = Tools.fTrans("&Speichern und Schließen")
        iSaveExit.Hint = Tools.fTrans("A-Plan Zeiterfassung schließen und neue und geänderte Daten in der A-Plan-Datenbank speichern")
        iExit.Caption = Tools.fTrans("Schließen &ohne Speichern")
        iExit.Hint = Tools.fTrans("A-Plan Zeiterfassung schließen und neue und geänderte Daten verwerfen")
        iAbout.Caption = Tools.fTrans("&Info")
        iAbout.Hint = Tools.fTrans("Info über die A-Plan Zeiterfassung")

        helpRibbonPage.Text = Tools.fTrans("Hilfe")
        helpRibbonPageGroup.Text = Tools.fTrans("Hilfe")
        iHelp.Caption = Tools.fTrans("&Hilfe")
        iHelp.Hint = Tools.fTrans("Öffnen der Onlinehilfe für die A-Plan Zeiterfassung")

        ' Only the product title is translated; the version suffix is added unchanged.
        Me.Text = Tools.fTrans("A-Plan Zeiterfassung") & " 2.1"
    End Sub

End Class
