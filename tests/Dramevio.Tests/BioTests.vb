Imports System.Reflection
Imports Dramevio

''' <summary>
''' Biography window (frmBio): its lists, the biography report, Generate SQL Scripts with
''' frmScriptOptions, the dependencies report, and All Data Objects > Generate SQL Script, all
''' through the SQL-DMO replacement against the stand-in.
''' </summary>
Public Class BioTests

    ''' <summary>
    ''' Each radio button must fill chkBoxRpt with its sorted names. Four objects of different kinds
    ''' are then checked, and the report is written under the biosave folder. Bound Columns mode is
    ''' also run, and the pages are checked by their text.
    ''' </summary>
    <Fact>
    Public Sub Biography_lists_each_kind_and_writes_the_report_opened_in_the_browser()
        Ui.WatchDialogs()
        Dim main As frmMain = StandIn.Connect()
        Dim bio As frmBio = OpenBio(main)
        Dim folder As String = BioDialogs.NewFolder()
        Dim settings = Dramevio.My.MySettings.Default
        ' My.Settings.Default is one shared object, so the two biography settings are kept here
        ' and restored in Finally. Later tests then see the values they had before.
        Dim saved As Boolean = settings.biosave, savedPath As String = settings.biosavepath
        Try
            Assert.Equal({"audit.OrderAudit", "dbo.Customers", "dbo.OrderItems", "dbo.Orders", "dbo.Products"}, Items(bio))
            bio.rbViews.Checked = True
            Assert.Equal({"dbo.vCustomerOrders"}, Items(bio))
            bio.rbProcs.Checked = True
            Assert.Equal({"dbo.usp_AddOrder", "dbo.usp_GetCustomerOrders"}, Items(bio))
            bio.rbFunctions.Checked = True
            Assert.Equal({"dbo.fn_CustomerOrders", "dbo.fn_OrderTotal", "dbo.fn_TopProducts"}, Items(bio))
            bio.rbBC.Checked = True
            ' In bound-columns mode the list holds one count line instead of object names: 4
            ' against this server, 8 in the version 8 test.
            Assert.Equal({"4 Items to report on"}, Items(bio))
            bio.rbAll.Checked = True
            ' 11 items = 5 tables + 1 view + 2 procedures + 3 functions, the sums of the four
            ' lists above.
            Assert.Equal(11, bio.chkBoxRpt.Items.Count)
            For Each item As String In {"dbo.Orders", "dbo.vCustomerOrders", "dbo.usp_AddOrder", "dbo.fn_OrderTotal"}
                bio.chkBoxRpt.SetItemChecked(bio.chkBoxRpt.Items.IndexOf(item), True)
            Next
            ' Options > biography folder, so the report does not ask for one.
            settings.biosave = True
            settings.biosavepath = folder
            Common.sDBx = "msdb" ' another window's database: the types are still looked up in SalesDB
            bio.tbGenerateRpt.PerformClick()
            Ui.Pump(300)

            ' The pages of objects are looked for under lower-cased names (dbo.orders.htm), while
            ' the table of contents keeps its mixed-case name.
            Dim toc As String = File.ReadAllText(Path.Combine(folder, "_Table_Of_Contents.htm"))
            Assert.Contains("<a href='dbo.orders.htm'>", toc)
            Assert.Contains("<a href='dbo.fn_ordertotal.htm'>", toc)
            Dim table As String = File.ReadAllText(Path.Combine(folder, "dbo.orders.htm"))
            For Each part As String In {"Order headers", "410000", "OrderDate", "DF_Orders_OrderDate", "(getdate())", "dflt_Zero",
                                        "trg_Orders_Audit", "IX_Orders_CustomerID", "CustomerID, OrderDate(-)", "dbo.OrderItems",
                                        "dbo.vCustomerOrders", "CREATE TABLE [dbo].[Orders]", "CONSTRAINT [CK_Orders_Status] CHECK ([Status] &gt;= 0", "FOREIGN KEY"}
                ' The entries are plain text, but "&gt;" is turned into ">" before the search. So
                ' the CK_Orders_Status entry requires a literal "[Status] >= 0" on the page, not
                ' the HTML entity.
                Assert.True(table.Contains(part.Replace("&gt;", ">")), "table page lacks " & part)
            Next
            Assert.Contains("CREATE VIEW dbo.vCustomerOrders", File.ReadAllText(Path.Combine(folder, "dbo.vcustomerorders.htm")))
            Dim proc As String = File.ReadAllText(Path.Combine(folder, "dbo.usp_addorder.htm"))
            Assert.Contains("@OrderID", proc)
            Assert.Contains("SET @OrderID = SCOPE_IDENTITY()", proc)
            Dim fn As String = File.ReadAllText(Path.Combine(folder, "dbo.fn_ordertotal.htm"))
            Assert.Contains("Return Value", fn)
            Assert.Contains("RETURN (SELECT SUM(Qty * Price)", fn)
            ' The wait is up to 5000 ms. On failure the message joins every location from
            ' Outside.Opened with "|" so the actual paths can be compared.
            Assert.True(Ui.PumpUntil(Function() Outside.Opened().Any(Function(l) l.Contains("_table_of_contents.htm") AndAlso l.EndsWith("_Table_Of_Contents.htm")), 5000),
                        String.Join("|", Outside.Opened()))
            ' The same folder setting is still in force, so Bound Columns Report.htm lands beside
            ' the biography pages.
            bio.rbBC.Checked = True
            bio.tbGenerateRpt.PerformClick()
            Ui.Pump(200)
            Dim bound As String = File.ReadAllText(Path.Combine(folder, "Bound Columns Report.htm"))
            For Each part As String In {">dbo.Customers<", ">Phone<", ">r_PhoneFormat<", ">Balance<", ">dbo.Products<", ">ListPrice<", ">dflt_Zero<"}
                Assert.True(bound.Contains(part), "bound columns page lacks " & part)
            Next
            ' Ui.Messages must still be empty after both reports.
            Assert.Empty(Ui.Messages)
        Finally
            ' This runs even when an assertion fails, so a failed run cannot leave biosave
            ' pointing at a folder that RemoveFolders is about to delete.
            settings.biosave = saved
            settings.biosavepath = savedPath
            bio.Close()
            BioDialogs.RemoveFolders()
        End Try
    End Sub

    ''' <summary>One file (with drops, permissions, a separate drop file, user types and biographies),
    ''' then separate folders in Unicode: each writes where its option says.</summary>
    <Fact>
    Public Sub Generate_SQL_Scripts_writes_one_file_or_separate_folders_as_chosen()
        Ui.WatchDialogs()
        BioDialogs.Watch()
        Dim main As frmMain = StandIn.Connect()
        Dim bio As frmBio = OpenBio(main)
        Try
            bio.rbAll.Checked = True
            For Each item As String In {"dbo.Customers", "dbo.vCustomerOrders", "dbo.usp_GetCustomerOrders", "dbo.fn_TopProducts"}
                bio.chkBoxRpt.SetItemChecked(bio.chkBoxRpt.Items.IndexOf(item), True)
            Next
            Dim oneFile As String = BioDialogs.NewFolder()
            ' BioDialogs.Answer calls this once, when its timer finds frmScriptOptions visible. It
            ' then presses OK, so every option the test wants must be set inside this lambda.
            BioDialogs.ScriptOptions = Sub(o)
                                           o.txtSavePath.Text = oneFile
                                           o.chkOneFile.Checked = True
                                           o.chkOneFileDrops.Checked = True
                                           o.chkPerm.Checked = True
                                           o.chkSepDrop.Checked = True
                                           o.chkUDDT.Checked = True
                                           o.chkBios.Checked = True
                                       End Sub
            bio.tbSQL.PerformClick()
            Ui.Pump(300)
            ' The expected tree is save path, server name, database. In the server name every
            ' backslash and slash becomes "-", so "host\inst" gives the folder "host-inst".
            Dim dbPath As String = Path.Combine(oneFile, sSRX.Replace("\", "-").Replace("/", "-"), "SalesDB")
            Assert.True(Ui.Said("Files saved to"), String.Join("|", Ui.Messages))
            Dim all As String = File.ReadAllText(Path.Combine(dbPath, "SalesDB.sql"))
            For Each part As String In {"drop table [dbo].[Customers]", "CREATE TABLE [dbo].[Customers] (", "[Phone] [PhoneNumber] NULL",
                                        "[Name] [nvarchar] (100) NOT NULL", "[CustomerID] [int] IDENTITY (1, 1) NOT NULL",
                                        "CONSTRAINT [PK_Customers] PRIMARY KEY CLUSTERED", "CONSTRAINT [DF_Customers_CreatedOn] DEFAULT (getdate()) FOR [CreatedOn]",
                                        "CREATE INDEX [IX_Customers_Email] ON [dbo].[Customers]([Email]) WITH  FILLFACTOR = 90",
                                        "GRANT  SELECT", "DENY  DELETE  ON [dbo].[Customers]  TO [webapp]",
                                        "exec sp_addextendedproperty N'MS_Description', N'Customer display name', N'user', N'dbo', N'table', N'Customers', N'column', N'Name'",
                                        "drop view [dbo].[vCustomerOrders]", "CREATE VIEW dbo.vCustomerOrders", "CREATE PROCEDURE dbo.usp_GetCustomerOrders",
                                        "CREATE FUNCTION dbo.fn_TopProducts", "EXEC sp_addtype N'Amount', N'money', N'not null'",
                                        "EXEC sp_addtype N'PhoneNumber', N'varchar (20)', N'null'"}
                ' With chkOneFile everything selected goes into SalesDB.sql. Each fragment below,
                ' from drops and grants to sp_addtype, must appear in that one file.
                Assert.True(all.Contains(part), "SalesDB.sql lacks " & part)
            Next
            ' dbo.Orders was not checked in this test, so its CREATE TABLE must be absent even
            ' though Customers refers to it.
            Assert.DoesNotContain("CREATE TABLE [dbo].[Orders]", all)
            Assert.False(Directory.Exists(Path.Combine(dbPath, "Tables")))
            ' With chkSepDrop the drop statements also go to Drops.sql, which must hold no CREATE
            ' at all.
            Dim drops As String = File.ReadAllText(Path.Combine(dbPath, "Drops.sql"))
            Assert.Contains("drop procedure [usp_GetCustomerOrders]", drops)
            Assert.Contains("EXEC sp_droptype 'PhoneNumber'", drops)
            Assert.DoesNotContain("CREATE", drops)
            ' chkBios adds a Biographies folder holding the lower-cased page of each scripted
            ' table.
            Assert.Contains("CREATE TABLE [dbo].[Customers]", File.ReadAllText(Path.Combine(dbPath, "Biographies", "dbo.customers.htm")))

            Dim sep As String = BioDialogs.NewFolder()
            ' A fresh folder and a new lambda, because the previous one was cleared when it was
            ' used. Only separate folders, user types and Unicode are set this time.
            BioDialogs.ScriptOptions = Sub(o)
                                           o.txtSavePath.Text = sep
                                           o.chkSeperateFolders.Checked = True
                                           o.chkUDDT.Checked = True
                                           o.chkUnicode.Checked = True
                                       End Sub
            ' Cleared so that the "Files saved to" check below can only be met by the second run.
            Ui.Messages.Clear()
            bio.tbSQL.PerformClick()
            Ui.Pump(300)
            dbPath = Path.Combine(sep, sSRX.Replace("\", "-").Replace("/", "-"), "SalesDB")
            Assert.True(Ui.Said("Files saved to"), String.Join("|", Ui.Messages))
            Dim tab As String = Path.Combine(dbPath, "Tables", "Customers.TAB")
            ' chkUnicode is expected to write UTF-16 little-endian with its byte order mark FF FE
            ' as the first two bytes.
            Assert.Equal({&HFF, &HFE}, File.ReadAllBytes(tab).Take(2).Select(Function(b) CInt(b)).ToArray())
            Assert.Contains("CREATE TABLE [dbo].[Customers]", File.ReadAllText(tab))
            ' chkOneFileDrops is not set in this run, so the table file must hold no drop.
            Assert.DoesNotContain("drop table", File.ReadAllText(tab))
            Assert.Contains("CREATE VIEW dbo.vCustomerOrders", File.ReadAllText(Path.Combine(dbPath, "Views", "vCustomerOrders.VIW")))
            Assert.Contains("CREATE PROCEDURE dbo.usp_GetCustomerOrders", File.ReadAllText(Path.Combine(dbPath, "StoredProcedures", "usp_GetCustomerOrders.PRC")))
            Assert.Contains("CREATE FUNCTION dbo.fn_TopProducts", File.ReadAllText(Path.Combine(dbPath, "User Defined Functions", "fn_TopProducts.UDF")))
            Assert.Contains("sp_addtype N'Amount'", File.ReadAllText(Path.Combine(dbPath, "UDDT", "UDDT.sql")))
            ' Separate-folder mode must not also write the one-file script.
            Assert.False(File.Exists(Path.Combine(dbPath, "SalesDB.sql")))
        Finally
            bio.Close()
            BioDialogs.RemoveFolders()
        End Try
    End Sub

    ''' <summary>Save Settings: the choices come back at the next opening until it is unchecked.</summary>
    <Fact>
    Public Sub Script_options_come_back_until_save_settings_is_unchecked()
        Ui.WatchDialogs()
        BioDialogs.Watch()
        Dim folder As String = BioDialogs.NewFolder()
        ' Set only by the third lambda. It becomes True if either the Save Settings box or the
        ' save path came back.
        Dim saved As Boolean = False
        BioDialogs.ScriptOptions = Sub(o)
                                       o.txtSavePath.Text = folder
                                       o.chkOneFile.Checked = True
                                       o.chkDefault.Checked = True
                                   End Sub
        ' ShowDialog blocks. The BioDialogs timer ticks during the modal loop, fills the dialog
        ' and presses OK. The first opening saves a path and one-file mode with Save Settings
        ' checked.
        Call New frmScriptOptions().ShowDialog()
        BioDialogs.ScriptOptions = Sub(o) o.chkDefault.Checked = False
        ' The second opening only unchecks Save Settings. After that, the third opening must show
        ' neither the box checked nor any path.
        Call New frmScriptOptions().ShowDialog()
        BioDialogs.ScriptOptions = Sub(o) saved = o.chkDefault.Checked OrElse o.txtSavePath.Text.Length > 0
        Call New frmScriptOptions().ShowDialog()
        Assert.False(saved)
        ' This test opens no main window, so it needs no Try and only removes its folder.
        BioDialogs.RemoveFolders()
    End Sub

    <Fact>
    Public Sub Dependencies_report_lists_children_of_a_table_and_parents_of_a_procedure()
        Ui.WatchDialogs()
        BioDialogs.Watch()
        Dim main As frmMain = StandIn.Connect()
        Dim bio As frmBio = OpenBio(main)
        Try
            bio.rbAll.Checked = True
            bio.chkBoxRpt.SetItemChecked(bio.chkBoxRpt.Items.IndexOf("dbo.Orders"), True)
            bio.chkBoxRpt.SetItemChecked(bio.chkBoxRpt.Items.IndexOf("dbo.usp_GetCustomerOrders"), True)
            ' The folder picker that tbDep opens is answered with this folder, and ObjDep.html is
            ' read from it.
            BioDialogs.FolderAnswer = BioDialogs.NewFolder()
            bio.tbDep.PerformClick()
            Ui.Pump(200)
            Dim page As String = File.ReadAllText(Path.Combine(BioDialogs.FolderAnswer, "ObjDep.html"))
            ' The page is split at the procedure's bold name. The text before it is the Orders
            ' section (children), and the text after it is usp_GetCustomerOrders (dependencies).
            Dim children As String = page.Substring(0, page.IndexOf("usp_GetCustomerOrders</b>"))
            Assert.Contains("<b>Orders</b><font face=arial color=blue size=2> (Table)</font> has the following children:", children)
            For Each part As String In {"vCustomerOrders <font face=arial color=blue size=2>(View)", "usp_AddOrder <font face=arial color=blue size=2>(Proc)",
                                        "trg_Orders_Audit <font face=arial color=blue size=2>(Trigger)", "OrderItems <font face=arial color=blue size=2>(Table)",
                                        "fn_CustomerOrders <font face=arial color=blue size=2>(UDF)"}
                Assert.True(children.Contains(part), "children lack " & part)
            Next
            Dim parents As String = page.Substring(page.IndexOf("usp_GetCustomerOrders</b>"))
            Assert.Contains("(Proc)</font> Dependencies:", parents)
            For Each part As String In {"vCustomerOrders <font face=arial color=blue size=2>(View)", "Customers <font face=arial color=blue size=2>(Table)",
                                        "Amount <font face=arial color=blue size=2>(UDDT)", "r_PhoneFormat <font face=arial color=blue size=2>(Rule)"}
                Assert.True(parents.Contains(part), "parents lack " & part)
            Next
            ' dflt_Zero is bound to columns of other tables, and it must not be listed among the
            ' procedure's parents.
            Assert.DoesNotContain("dflt_Zero", parents)
            Assert.True(Ui.Said("Do you want to view the file now?"), String.Join("|", Ui.Messages))
        Finally
            bio.Close()
            BioDialogs.RemoveFolders()
        End Try
    End Sub

    <Fact>
    Public Sub All_Data_Objects_generates_the_script_of_each_selected_object()
        Ui.WatchDialogs()
        BioDialogs.Watch()
        Dim main As frmMain = StandIn.Connect()
        main.OpenLeaf(StandIn.Node(main, "Databases", "SalesDB", "User Defined", "All Data Objects"))
        Dim grid As frmChildX = main.MdiChildren.OfType(Of frmChildX)().First()
        Try
            ' More than 20 rows means the grid has loaded enough objects to find all 13 names
            ' wanted below. The wait is up to 5000 ms.
            Assert.True(Ui.PumpUntil(Function() grid.DataGridView1.Rows.Count > 20, 5000))
            Dim wanted() As String = {"dbo.Customers", "dbo.vCustomerOrders", "dbo.usp_AddOrder", "dbo.fn_OrderTotal", "dbo.fn_CustomerOrders",
                                      "dbo.dflt_Zero", "dbo.DF_Customers_CreatedOn", "dbo.r_PhoneFormat", "dbo.trg_Orders_Audit",
                                      "dbo.PK_Customers", "dbo.FK_Orders_Customers", "dbo.CK_Orders_Status", "dbo.UQ_Products_Name"}
            grid.DataGridView1.ClearSelection()
            For Each row As DataGridViewRow In grid.DataGridView1.Rows
                ' Cells of the Object column are trimmed before the lookup, so padded names still
                ' match.
                If wanted.Contains(CStr(row.Cells("Object").Value).Trim()) Then row.Selected = True
            Next
            grid.mnuShowCode.PerformClick()
            ' The script is taken from the first entry of Ui.Scripts. If nothing arrives in 5000
            ' ms, the messages are shown instead.
            Assert.True(Ui.PumpUntil(Function() Ui.Scripts.Count > 0, 5000), String.Join("|", Ui.Messages))
            Dim code As String = Ui.Scripts(0)
            For Each part As String In {"CREATE TABLE [dbo].[Customers]", "exec sp_addextendedproperty N'MS_Description', N'One row per customer'",
                                        "CREATE VIEW dbo.vCustomerOrders", "CREATE PROCEDURE dbo.usp_AddOrder", "CREATE FUNCTION dbo.fn_OrderTotal",
                                        "CREATE FUNCTION dbo.fn_CustomerOrders", "CREATE DEFAULT dbo.dflt_Zero AS 0",
                                        "ALTER TABLE [dbo].[Customers] ADD " & vbCrLf & vbTab & "CONSTRAINT [DF_Customers_CreatedOn] DEFAULT (getdate()) FOR [CreatedOn]",
                                        "CREATE RULE dbo.r_PhoneFormat", "CREATE TRIGGER dbo.trg_Orders_Audit ON dbo.Orders",
                                        "CONSTRAINT [PK_Customers] PRIMARY KEY CLUSTERED", "CONSTRAINT [FK_Orders_Customers] FOREIGN KEY",
                                        "REFERENCES [dbo].[Customers]", "CONSTRAINT [CK_Orders_Status] CHECK ([Status] >= 0 AND [Status] <= 3)", "[UQ_Products_Name]"}
                Assert.True(code.Contains(part), "script lacks " & part)
            Next
            Assert.Empty(Ui.Messages)
        Finally
            grid.Close()
            BioDialogs.RemoveFolders()
        End Try
    End Sub

    ''' <summary>SQL Server 2000: the version 8 lists and the bound columns of GenerateBoundColumnsReport
    ''' (the count is read from its table boundcols).</summary>
    <Fact>
    Public Sub Version_8_lists_and_bound_columns_report()
        Ui.WatchDialogs()
        ' This starts a second server with major version 8, and the next lines connect to it. The
        ' assertion then confirms that the script object read 8 from it.
        Dim server As String = StandIn.Start(8)
        Dim main As frmMain = StandIn.Connect(server)
        Assert.Equal(8, mScriptObj.MajorVersionSQL)
        Dim bio As frmBio = OpenBio(main)
        Dim folder As String = BioDialogs.NewFolder()
        Dim settings = Dramevio.My.MySettings.Default
        Dim saved As Boolean = settings.biosave, savedPath As String = settings.biosavepath
        Try
            Assert.Equal({"audit.OrderAudit", "dbo.Customers", "dbo.OrderItems", "dbo.Orders", "dbo.Products"}, Items(bio))
            bio.rbProcs.Checked = True
            Assert.Equal({"dbo.usp_AddOrder", "dbo.usp_GetCustomerOrders"}, Items(bio))
            bio.rbAll.Checked = True
            Assert.Equal(11, bio.chkBoxRpt.Items.Count)
            bio.rbBC.Checked = True
            ' Against version 8 the bound-columns count is 8, where the default server gives 4.
            Assert.Equal({"8 Items to report on"}, Items(bio))
            settings.biosave = True
            settings.biosavepath = folder
            bio.tbGenerateRpt.PerformClick()
            Ui.Pump(200)
            Dim page As String = File.ReadAllText(Path.Combine(folder, "Bound Columns Report.htm"))
            ' "User Defind Data Type" is matched letter for letter as the page writes it. Type,
            ' rule and default columns must each appear with their bound object.
            For Each part As String In {"User Defind Data Type", ">Customers<", ">Phone<", ">PhoneNumber<", ">Balance<", ">Amount<",
                                        ">Rule<", ">r_PhoneFormat<", ">Default<", ">ListPrice<", ">dflt_Zero<"}
                Assert.True(page.Contains(part), "bound columns page lacks " & part)
            Next
            Assert.Empty(Ui.Messages)
        Finally
            settings.biosave = saved
            settings.biosavepath = savedPath
            bio.Close()
            BioDialogs.RemoveFolders()
        End Try
    End Sub

    ''' <summary>
    ''' This opens SalesDB &gt; Biography from the tree and takes the first frmBio among the MDI
    ''' children. First throws if the window did not open.
    ''' </summary>
    Private Shared Function OpenBio(ByVal main As frmMain) As frmBio
        main.OpenLeaf(StandIn.Node(main, "Databases", "SalesDB", "Biography"))
        Dim bio As frmBio = main.MdiChildren.OfType(Of frmBio)().First()
        Ui.Pump(200)
        Return bio
    End Function

    ''' <summary>
    ''' Items are turned into strings so they can be compared with a String array in Assert.Equal.
    ''' </summary>
    Private Shared Function Items(ByVal bio As frmBio) As String()
        Return bio.chkBoxRpt.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
    End Function
End Class

''' <summary>
''' Answers the dialogs of the Biography window: the script options (filled by ScriptOptions, then
''' OK; Cancel when none is set), the folder picker (FolderAnswer, or Cancel); Ui keeps the text of
''' frmScript.
''' </summary>
Friend Module BioDialogs
    ''' <summary>
    ''' Nothing makes Answer cancel the folder picker. Otherwise the picker gets OK with this path.
    ''' </summary>
    Friend FolderAnswer As String
    ''' <summary>
    ''' This is one-shot: Answer clears it before calling it, so a second options dialog is
    ''' cancelled unless a new lambda is set.
    ''' </summary>
    Friend ScriptOptions As Action(Of frmScriptOptions)
    ''' <summary>
    ''' The timer is created once and never stopped. Later calls to Watch only reset the two
    ''' answers.
    ''' </summary>
    Private mTimer As Timer

    Friend Sub Watch()
        FolderAnswer = Nothing
        ScriptOptions = Nothing
        If mTimer Is Nothing Then
            mTimer = New Timer With {.Interval = 100}
            AddHandler mTimer.Tick, AddressOf Answer
            mTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Every folder handed out by NewFolder since the last RemoveFolders.
    ''' </summary>
    Private ReadOnly Folders As New List(Of String)

    ''' <summary>A new empty folder for the output of one run; RemoveFolders deletes it.</summary>
    Friend Function NewFolder() As String
        ' The name is "dramevio-bio-" followed by the first 8 hex digits of a GUID without
        ' hyphens, under the temp path.
        Dim d As String = Path.Combine(Path.GetTempPath(), "dramevio-bio-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(d)
        Folders.Add(d)
        Return d
    End Function

    Friend Sub RemoveFolders()
        For Each d As String In Folders
            ' The delete is recursive, which also removes the Server\SalesDB trees that the
            ' scripts create. Folders already gone are skipped.
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
        Folders.Clear()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        ' The open forms are copied first, because pressing OK or Cancel closes a form and would
        ' change Application.OpenForms during the loop.
        For Each f As Form In New ArrayList(Application.OpenForms)
            If Not f.Visible Then Continue For
            If TypeOf f Is frmScriptOptions Then
                Dim o As frmScriptOptions = CType(f, frmScriptOptions)
                Dim fill As Action(Of frmScriptOptions) = ScriptOptions
                ' This is cleared before fill runs, so a dialog still open at the next tick cannot
                ' be filled twice.
                ScriptOptions = Nothing
                If fill Is Nothing Then
                    o.btnCancel.PerformClick()
                Else
                    fill(o)
                    o.btnOK.PerformClick()
                End If
            ElseIf f.GetType().Name = "DialogForm" Then
                Dim owner As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                If TypeOf owner Is FolderBrowserDialog Then
                    If FolderAnswer Is Nothing Then
                        ' Setting DialogResult on a form shown modally closes it, and ShowDialog
                        ' returns that result.
                        f.DialogResult = DialogResult.Cancel
                    Else
                        ' SelectedPath is set before OK, so the code that opened the picker reads
                        ' FolderAnswer as the chosen folder.
                        CType(owner, FolderBrowserDialog).SelectedPath = FolderAnswer
                        f.DialogResult = DialogResult.OK
                    End If
                End If
            End If
        Next
    End Sub
End Module
