' Starts the time-tracking form. It applies the skin, picks icon sets and column widths by screen
' scale, and stops unless the registry Open flag is set. It then builds a connection string from
' registry values for a Jet file, SQL Server or MySQL through ODBC, opens it and checks that the
' configured resource exists. After that it loads calendars, tasks, task bars, holidays and
' absences, attaches actual and working times to the resource, and fills the tree list and the
' per-day duration list. For the three known connection types, failures show a translated error
' box and end the process.
Imports DevExpress.LookAndFeel
Imports System.IO
Imports DevExpress.XtraTreeList
Imports System.Resources
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Registry Parameters"

#End Region

#Region "Resource List and corresponding Group List"

#End Region

#Region "Controls"

#End Region

#Region "Functions"
    ''' <summary>
    ''' Main application startup
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Main() As Boolean

        ' Sets the application-wide default DevExpress skin, so every control using the default
        ' look and feel takes it on.
        DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = "Office 2013 Light Gray"

        Dim Opened_By_SOLREREL As Boolean
        Dim LastMsg As Object

        LastMsg = My.Computer.Registry.GetValue(RegRoot & "TimeTracking", "LastMsgShow", DateSerial(2014, 1, 1))

        Init()                          ' set the tool texts to the language specific values

        ' At a scale of 1.5 or more, ImageCollection2 serves the tree and combo box and three
        ' column widths are scaled. Below that, ImageCollection1 is used and the ribbon icons are
        ' reloaded from disk.
        If ScreenScale >= 1.5 Then
            HiDPI = True
            treeList.SelectImageList = ImageCollection2
            treeList.ColumnsImageList = ImageCollection2
            treeList.StateImageList = ImageCollection2
            RepositoryItemImageComboBox1.SmallImages = ImageCollection2

            ' A fractional product is rounded when stored back into the integer width. For
            ' example, 75 * 1.5 = 112.5 becomes 112, since the implicit conversion rounds halves
            ' to even.
            iGroup.Width = iGroup.Width * ScreenScale
            iResource.Width = iResource.Width * ScreenScale
            iLevel.Width = iLevel.Width * ScreenScale
        Else
            HiDPI = False
            ' The first missing or unreadable file ends this block silently. Entries replaced
            ' before it keep their new image and later ones keep their designer image. Indices 7
            ' and 10 are never replaced.
            Try
                ' Icons are read from the Images16 folder beside the executable.
                Dim DevEx_Path As String = Application.StartupPath & "\Images16\"
                ribbonImageCollection.Images.Item(0) = Image.FromFile(DevEx_Path & "folder_open.png")
                ribbonImageCollection.Images.Item(1) = Image.FromFile(DevEx_Path & "media_play.png")
                ribbonImageCollection.Images.Item(2) = Image.FromFile(DevEx_Path & "media_stop.png")
                ribbonImageCollection.Images.Item(3) = Image.FromFile(DevEx_Path & "withoutTimes.png")
                ribbonImageCollection.Images.Item(4) = Image.FromFile(DevEx_Path & "withTimes.png")
                ribbonImageCollection.Images.Item(5) = Image.FromFile(DevEx_Path & "AllTimes.png")
                ribbonImageCollection.Images.Item(6) = Image.FromFile(DevEx_Path & "ParentTimes.png")
                ribbonImageCollection.Images.Item(8) = Image.FromFile(DevEx_Path & "floppy_disk.png")
                ribbonImageCollection.Images.Item(9) = Image.FromFile(DevEx_Path & "close.png")

                ribbonImageCollection.Images.Item(11) = Image.FromFile(DevEx_Path & "element.png")
                ribbonImageCollection.Images.Item(12) = Image.FromFile(DevEx_Path & "elements_cascade.png")
                ribbonImageCollection.Images.Item(13) = Image.FromFile(DevEx_Path & "elements_tree.png")
                ribbonImageCollection.Images.Item(14) = Image.FromFile(DevEx_Path & "clock_forward.png")
                ribbonImageCollection.Images.Item(15) = Image.FromFile(DevEx_Path & "check.png")
                ribbonImageCollection.Images.Item(16) = Image.FromFile(DevEx_Path & "delete.png")
                ribbonImageCollection.Images.Item(17) = Image.FromFile(DevEx_Path & "refresh.png")

                ribbonImageCollection.Images.Item(18) = Image.FromFile(DevEx_Path & "stopwatch2.png")
                ribbonImageCollection.Images.Item(19) = Image.FromFile(DevEx_Path & "Worktime.png")
                ribbonImageCollection.Images.Item(20) = Image.FromFile(DevEx_Path & "clock.png")
                ribbonImageCollection.Images.Item(21) = Image.FromFile(DevEx_Path & "Completed.png")

                ribbonImageCollection.Images.Item(22) = Image.FromFile(DevEx_Path & "about.png")
                ribbonImageCollection.Images.Item(23) = Image.FromFile(DevEx_Path & "question.png")

                ribbonImageCollection.Images.Item(24) = Image.FromFile(DevEx_Path & "close_floppy_disk.png")

            Catch
            End Try
            ' These assignments follow the Try, so they run even when loading the icon files
            ' failed.
            treeList.SelectImageList = ImageCollection1
            treeList.ColumnsImageList = ImageCollection1
            treeList.StateImageList = ImageCollection1
            RepositoryItemImageComboBox1.SmallImages = ImageCollection1
            ' The memo note images and the filter button image are only assigned on this
            ' non-scaled path.
            RepositoryItemMemoExEdit1.Images = ImageCollectionNote16
            Btn_FilterDurationPerDay.Image = My.Resources.Resources.funnel
        End If

        ' only allowed to start from A-PLAN
        Opened_By_SOLREREL = My.Computer.Registry.GetValue(RegRoot & "TimeTracking", "Open", False)
        ' An absent Open value gives the default False, so a missing value blocks startup the same
        ' way as an explicit False.
        If Not Opened_By_SOLREREL Then
            MessageBoxEx.Show(fTrans("Fehler beim Öffnen"), fTrans("Die Zeiterfassung kann nur von A-Plan aus geöffnet werden!"), fTrans("Bitte starten Sie die Zeiterfassung von A-Plan aus im Menü 'Extras'."), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 9999, "", False)
            ' Environment.Exit ends the process at once; nothing after it in Main runs.
            Environment.Exit(0)
        End If

        ' Missing path and file values become empty strings, which flow straight into the Jet
        ' connection string below.
        Data_Path = My.Computer.Registry.GetValue(RegRoot & "Files", "Data_Path", "")
        DBName = My.Computer.Registry.GetValue(RegRoot & "Files", "File", "")
        Profile_Path_local = My.Computer.Registry.GetValue(RegRoot & "Files", "Profile_Path_local", "")
        ' A missing ConnType falls back to X_CONN_JET, the local Access/Jet database.
        ConnType = My.Computer.Registry.GetValue(RegRoot & "Files", "ConnType", X_CONN_JET)

        Dim MySQLDBaseName As String = ""
        Dim MySQLServerName As String = ""
        Dim MySQLServerUID As String = ""
        Dim MySQLServerPWD As String = ""
        Dim RegKey As Microsoft.Win32.RegistryKey

        ' Opened writable under the current user so the PW value can be deleted below. If the key
        ' does not exist, RegKey is Nothing; the guarded DeleteValue calls and the check before
        ' Close allow for that.
        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey(RegRootShort & "Files", True)

        Select Case ConnType

            Case X_CONN_JET
                ' The extension is added here, so the data source becomes Data_Path, a backslash,
                ' then the name with ".apl". File "Plan" in folder "D" gives "D\Plan.apl".
                DBName = DBName & ".apl"
                Connection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Data_Path & "\" & DBName & ";Persist Security Info=True"

            Case X_CONN_SQL
                MySQLDBaseName = My.Computer.Registry.GetValue(RegRoot & "Files", "ServerDBName", "")
                MySQLServerName = My.Computer.Registry.GetValue(RegRoot & "Files", "ServerName", "")
                MySQLServerUID = My.Computer.Registry.GetValue(RegRoot & "Files", "ServerUID", "")
                MySQLServerPWD = My.Computer.Registry.GetValue(RegRoot & "Files", "PW", "")
                ' The string default "0" is converted to Integer. Only the value 1 selects
                ' integrated Windows security; any other value sends UID and PWD.
                Dim MySQLWinAuth As Integer = My.Computer.Registry.GetValue(RegRoot & "Files", "SQLWinAuth", "0")
                If MySQLWinAuth = 1 Then
                    Connection.ConnectionString = "Provider=SQLOLEDB;Data Source=" & MySQLServerName & ";Integrated Security=SSPI"
                    ' Len is used as a condition: a nonzero length appends the database name, an
                    ' empty name leaves that part out.
                    If Len(MySQLDBaseName) Then Connection.ConnectionString = Connection.ConnectionString & ";database=" & MySQLDBaseName
                Else
                    Connection.ConnectionString = "provider=sqloledb;server=" & MySQLServerName
                    If Len(MySQLDBaseName) Then Connection.ConnectionString = Connection.ConnectionString & ";database=" & MySQLDBaseName
                    Connection.ConnectionString = Connection.ConnectionString & ";UID=" & MySQLServerUID & ";PWD=" & MySQLServerPWD
                End If
                Try
                    ' The password is removed from the registry once it is in the connection
                    ' string, so a later start reading PW gets the empty default. Any failure,
                    ' including a missing value, is ignored.
                    RegKey.DeleteValue("PW")
                Catch
                End Try

            Case X_CONN_MYSQL
                MySQLDBaseName = My.Computer.Registry.GetValue(RegRoot & "Files", "ServerDBName", "")
                MySQLServerName = My.Computer.Registry.GetValue(RegRoot & "Files", "ServerName", "")
                MySQLServerUID = My.Computer.Registry.GetValue(RegRoot & "Files", "ServerUID", "")
                MySQLServerPWD = My.Computer.Registry.GetValue(RegRoot & "Files", "PW", "")

                Dim sPort As String
                Dim i As Integer
                ' A port may follow the server name after a colon. "dbsrv:3307" gives i = 6, sPort
                ' "3307" and server "dbsrv"; without a colon, i is 0 and no port is added.
                i = InStr(MySQLServerName, ":")
                sPort = ""
                If i Then
                    sPort = Mid$(MySQLServerName, i + 1)
                    MySQLServerName = Strings.Left(MySQLServerName, i - 1)
                End If

                If Len(sPort) Then
                    Connection.ConnectionString = "Provider=MSDASQL;DRIVER={MySQL ODBC 3.51 Driver};server=" & MySQLServerName & ";port=" & sPort
                Else
                    Connection.ConnectionString = "Provider=MSDASQL;DRIVER={MySQL ODBC 3.51 Driver};server=" & MySQLServerName
                End If

                If Len(MySQLDBaseName) Then Connection.ConnectionString = Connection.ConnectionString & ";database=" & MySQLDBaseName
                ' Credentials and the fixed Option value are appended last, after the optional
                ' database name.
                Connection.ConnectionString = Connection.ConnectionString & ";UID=" & MySQLServerUID & ";PWD=" & MySQLServerPWD & ";Option=16387"
                Try
                    ' Same password removal as for SQL Server. Only X_CONN_SQL and X_CONN_MYSQL do
                    ' this; the Access path never touches the PW value.
                    RegKey.DeleteValue("PW")
                Catch
                End Try

        End Select
        ' The key is closed only if OpenSubKey found it.
        If Not IsNothing(RegKey) Then RegKey.Close()

        ' identify the current user
        Res.ID_No = My.Computer.Registry.GetValue(RegRoot & "TimeTracking", "Res_ID_No", 0)
        ' Missing resource identifiers default to 0 and are then checked against the database
        ' below.
        Res.Ord_ID = My.Computer.Registry.GetValue(RegRoot & "TimeTracking", "Res_Ord_ID", 0)
        Res.Pro_ID = My.Computer.Registry.GetValue(RegRoot & "TimeTracking", "Res_Pro_ID", 0)
        Dim ResName As Object
        ' The resource name is only used in the not-found message.
        ResName = My.Computer.Registry.GetValue(RegRoot & "TimeTracking", "Res_Name", 0)

        ' Try to open the connection, will fail if a connection is already open
        Try
            Connection.Open()
        Catch Ex As Exception
            ' The message names the database file for Jet and the database name for the two server
            ' types.
            Select Case ConnType
                Case X_CONN_JET
                    MessageBoxEx.Show(fTrans("Fehler beim Öffnen"), fTrans("Die Datenbank") & " '" & Data_Path & "\" & DBName & "' " & fTrans("konnte nicht geöffnet werden!"), fTrans("Fehler: ") & Ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 9999, "", False)
                Case X_CONN_SQL, X_CONN_MYSQL
                    MessageBoxEx.Show(fTrans("Fehler beim Öffnen"), fTrans("Die Datenbank") & " '" & MySQLDBaseName & "' " & fTrans("konnte nicht geöffnet werden!"), fTrans("Fehler: ") & Ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 9999, "", False)
            End Select

            Environment.Exit(0)      ' closes the program
        End Try

        Try
            ' The resource read from the registry must exist in the database before any data is
            ' loaded; otherwise the program ends.
            If Not Check_Existence_of_Res(Res, Connection) Then
                MessageBoxEx.Show(fTrans("Ressource nicht gefunden!"), fTrans("Es wurde keine Ressource mit der Bezeichnung") & " '" & ResName & "' " & "(ID: " & Res.ID_No & ") " & fTrans("gefunden!"), fTrans("Die Zeiterfassung kann daher nicht geöffnet werden!"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 9999, "", False)
                Environment.Exit(0)
            End If

            ' Read the Calendar data, needed for calculating normal times
            Dim Calendars As List(Of Calendar) = Read_Calendars_from_DB(Connection)

            ' Read the Task data
            Dim Tasks As List(Of Task) = Read_Tasks_from_DB(Connection)

            ' Read the TaskBar data
            Dim Taskbars As List(Of TaskBar) = Read_TaskBars_from_DB(Connection)

            ' Read the Holiday data
            Dim Holidays As List(Of Absence) = Read_Holidays_from_DB(RegRoot)

            ' Now read the Absence Date from the table tblAbsence
            Dim Absences As List(Of Absence) = Read_Absences_from_DB(Res, Connection)

            ' Read all Resources and groups from A-Plan DB and write the level, group and resource into the Resource List
            Fill_Group_and_Resource_List()

            ' Add the actual tasks to the resource list
            Add_actTimes_to_Res(Me.Res, Connection)

            ' Add the working times to the resource list
            Add_WorkingTimes_to_Res(Me.Res, Calendars, Holidays, Absences, Connection)

            ' The Worktime registry flag, default False, is passed to TreeList_Fill.
            Dim workTime As Boolean = My.Computer.Registry.GetValue(RegRoot & "TimeTracking", "Worktime", False)
            ' The flag is True only while TreeList_Fill runs. If the fill throws, it stays True,
            ' but the Catch below then exits.
            TreeList_Fill_Performing = True
            TreeList_Fill(Me, ColIDs, Tasks, Taskbars, treeList, Connection, workTime)
            TreeList_Fill_Performing = False
            ' This runs after the fill because it reads its totals from the populated tree.
            Fill_Lst_DurationPerDay(treeList, ColIDs, Me)       ' creates the list of total durations per date

        Catch Ex As Exception

            ' Load failures report the file path for Jet or the database name for servers, then
            ' exit. A ConnType outside these cases shows nothing and Main returns.
            Select Case ConnType
                Case X_CONN_JET
                    MessageBoxEx.Show(fTrans("Fehler beim Öffnen"), fTrans("Beim Öffnen der Datenbank '") & Data_Path & "\" & DBName & fTrans("' ist ein Fehler aufgetreten!"), fTrans("Fehler: ") & Ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 9999, "", False)
                    Environment.Exit(0)
                Case X_CONN_SQL, X_CONN_MYSQL
                    MessageBoxEx.Show(fTrans("Fehler beim Öffnen"), fTrans("Beim Öffnen der Datenbank '") & MySQLDBaseName & fTrans("' ist ein Fehler aufgetreten!"), fTrans("Fehler: ") & Ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 9999, "", False)
                    Environment.Exit(0)
            End Select

        End Try


    End Function

#End Region

End Class
