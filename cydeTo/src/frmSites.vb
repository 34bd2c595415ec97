' Receives a block of directive text through Init and, in LoadSites, splits it into records, acts
' on every record wrapped in '#' characters by its tag, and drives the filtering object oVxD,
' global flags, saved settings and the blocked-hours display in the tray form. Init must run
' before LoadSites, because StrResult is the only input LoadSites reads. While the records are
' processed, the form shows progress and a running count of loaded addresses. SetupDatabase
' empties the sites table of the application's Access database and refills it with the URL and SIT
' records of a given record list.
Option Strict Off
Option Explicit On
Friend Class frmSites
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Raw directive text stored by Init and split by LoadSites; it is empty until Init is called.
	''' </summary>
	Dim StrResult As String
	
	Public Sub Init(ByRef TheString As String)
		StrResult = TheString
	End Sub
	
	''' <summary>
	''' Mode chooses the record separator: "&lt;@&gt;" for CYDETO_V3, otherwise CR+LF. Recover hides
	''' the form. blnResult is set to True on the normal path and again in the error handler, so the
	''' function returns True in both cases.
	''' </summary>
	Public Function LoadSites(ByRef Mode As Short, ByVal Recover As Boolean) As Boolean
		
		Dim Site_As_String() As String
		Dim AddressParts() As String
		
		Dim lngI As Integer
		Dim lport As Integer
		Dim PortMode As Short
		Dim protocol As Short
		Dim blnResult As Boolean
		Dim NumOfAddresses As Integer
		
		
		Dim Array_Split() As String
		
		lblAdresses.Visible = False
		' Any runtime error, such as CInt overflowing on a large number, abandons the rest of the
		' records. Execution then resumes at ContinueLoadSites, so blocked hours are still applied
		' and the progress bar is still filled.
		On Error GoTo FaultHandlerLoadSites
		
		Me.Visible = True
		If Recover Then
			Me.Visible = False
			WriteToLog("(LoadSites): entering recover mode")
		Else
			Me.Visible = True
		End If
		blnResult = True
		Me.Height = 95
		
		If Mode = CYDETO_V3 Then
			Array_Split = Split(StrResult, "<@>")
		Else
			Array_Split = Split(StrResult, Chr(13) & Chr(10))
		End If
		ProgressBar.style = System.Windows.Forms.ProgressBarStyle.Blocks
		ProgressBar.Enabled = True
		ProgressBar.Minimum = 0
		' The bar's maximum is the last record index, so ProgressBar.Value = lngI reaches it
		' exactly on the final record.
		ProgressBar.Maximum = UBound(Array_Split)
		
		For lngI = 0 To UBound(Array_Split)
			ProgressBar.Value = lngI
			PortMode = 0
			' Tabs become spaces before trimming, so whitespace around the leading and trailing
			' '#' does not stop the record from being recognised.
			Array_Split(lngI) = Trim(Replace(Array_Split(lngI), Chr(9), " "))
			' Only records that begin and end with '#' are processed; others are skipped. For
			' example, "#URL#example.com#1#80#" splits into "", "URL", "example.com", "1", "80",
			' "", so the tag is in element 1 and the arguments start at element 2.
			If Strings.Left(Array_Split(lngI), 1) = "#" And Strings.Right(Array_Split(lngI), 1) = "#" Then
				Site_As_String = Split(Array_Split(lngI), "#")
				Select Case Site_As_String(1)
					Case "UMS" ' User Message
						WriteToLog("Comm-LoadSites - User Message  - " & Site_As_String(2))
						Message(-1, MsgBoxStyle.OKOnly, Msg(MSG_MESSAGE), Site_As_String(2))
					Case "URL" ' URL
						' Addresses longer than 120 characters are never passed to the driver.
						' They are reported through ErrHnd with the Msg(URL_TOO_LONG) prefix.
						If Len(Site_As_String(2)) <= MAX_URL_LENGTH Then
							' PortMode 2 is kept when field 3 is absent, empty or not 0, 1 or 2.
							' lport and protocol are declared outside the loop and not reset per
							' record, so a record without these fields reuses values from an
							' earlier URL record, or 0 at first.
							PortMode = 2
							If UBound(Site_As_String) > 2 Then
								If Len(Site_As_String(3)) > 0 Then
									' Val returns 0 for non-numeric text, so a field like "x" is
									' handled the same as "0": PortMode 1, protocol 0.
									If Val(Site_As_String(3)) = 0 Then
										PortMode = 1
										protocol = 0
									End If
									If Val(Site_As_String(3)) = 1 Then
										PortMode = 1
										protocol = 1
									End If
									If Val(Site_As_String(3)) = 2 Then
										PortMode = 0
										protocol = 0
									End If
								End If
							End If
							' Field 4 is the port number; in the example above lport becomes 80.
							If UBound(Site_As_String) > 3 Then
								If Len(Site_As_String(4)) > 0 Then
									lport = CInt(Val(Site_As_String(4)))
								End If
							End If
							
							' Blank addresses are not sent to the driver and are not counted.
							If Len(Trim(Site_As_String(2))) > 0 Then
								If InStr(Site_As_String(2), "mail.google") > 0 Then
									WriteToLog(Site_As_String(2) & " : blocking mode: " & lport)
								End If
								oVxD.AddURL(Site_As_String(2), protocol, PortMode, lport)
								NumOfAddresses = NumOfAddresses + 1
								lblAdresses.Visible = True
								lblNmbAddresses.Visible = True
								Me.Refresh()
								lblNmbAddresses.Text = NumOfAddresses
							End If
						Else
							Call ErrHnd(Msg(URL_TOO_LONG) & Site_As_String(2))
						End If
					Case "CFL" ' BLOCK_OFFENDING_PAGE
						WriteToLog("Comm-LoadSites -  BLOCK_OFFENDING_PAGE ")
						' A tagged record always has a field 2 after splitting, so this call runs
						' for each CFL record. The level is Val of field 2, which is 0 for text
						' that is not a number.
						If UBound(Site_As_String) > 1 Then
							If Len(Site_As_String(2)) >= 0 Then
								oVxD.Action(IO_CONTROL_CONTENT_FILTERING_LEVEL, CInt(Val(Site_As_String(2))), 0, 0, 0, 0, 0)
							End If
						End If
					Case "BOP" ' BLOCK_OFFENDING_PAGE
						WriteToLog("Comm-LoadSites -  BLOCK_OFFENDING_PAGE ")
						If UBound(Site_As_String) > 1 Then
							If Len(Site_As_String(2)) >= 0 Then
								oVxD.Action(IO_CONTROL_BLOCK_OFFENDING_PAGE, 1, 0, 0, 0, 0, 0)
							End If
						End If
					Case "BOB" 'Security mode: Block Offending Blocs
						WriteToLog("Comm-LoadSites -  BLOCK_OFFENDING_BLOC ")
						If UBound(Site_As_String) > 1 Then
							If Len(Site_As_String(2)) >= 0 Then
								oVxD.Action(IO_CONTROL_BLOCK_OFFENDING_BLOC, 1, 0, 0, 0, 0, 0)
							End If
						End If
					Case "BLH" 'Block hours
						WriteToLog("Comm-LoadSites -  BLOCKED HOURS ")
						WriteToLog("Comm-LoadSites - " & Site_As_String(2))
						' The value is stored as written. After the loop, any non-empty value
						' makes FrmTray.SetBlockedHours run once.
						gl_BlockedHours = Site_As_String(2)
					Case "ACL"
						' All three list flags are cleared first, so after this record at most one
						' of them is True. A code that matches no branch leaves all three False.
						IS_BLACK_LIST = False
						IS_REMOTE_WHITE_LIST = False
						IS_REMOTE_GRAY_LIST = False
						WriteToLog("Comm-LoadSites -  ACTIVE_LIST ")
						If UBound(Site_As_String) > 1 Then
							If Len(Site_As_String(2)) >= 0 Then
								' IsIn decides whether the code is one of the listed values. The
								' black-list branch also turns on reporting of visited sites
								' before it selects list 1 and stores RBL=1 and RWL=0.
								If IsIn(CInt(Val(Site_As_String(2))), 1, 4, 5, -9999) Then 'ACL_BLACK_LIST
									oVxD.Action(IO_CONTROL_REPORT_VISITED_SITES, 0, 0, 0, 0, 0, 0)
									IS_BLACK_LIST = True
									oVxD.Action(IO_CONTROL_SET_ACTIVE_LIST, 1, 0, 0, 0, 0, 255)
									VxdSaveSetting("Software\", "cydeTo", "RBL", 1)
									VxdSaveSetting("Software\", "cydeTo", "RWL", 0)
								End If
								If Val(Site_As_String(2)) = 2 Then 'ACL_REMOTE_WHITE_LIST
									IS_REMOTE_WHITE_LIST = True
									oVxD.Action(IO_CONTROL_SET_ACTIVE_LIST, 2, 0, 0, 0, 0, 255)
									VxdSaveSetting("Software\", "cydeTo", "RWL", 1)
									VxdSaveSetting("Software\", "cydeTo", "RBL", 0)
								End If
								If Val(Site_As_String(2)) = 3 Then
									IS_REMOTE_GRAY_LIST = True
									oVxD.Action(IO_CONTROL_SET_ACTIVE_LIST, 3, 0, 0, 0, 0, 255)
									VxdSaveSetting("Software\", "cydeTo", "RGL", 1)
									VxdSaveSetting("Software\", "cydeTo", "RBL", 0)
									VxdSaveSetting("Software\", "cydeTo", "RWL", 0)
								End If
								WriteToLog("Comm-LoadSites -  ACTIVE_LIST " & Val(Site_As_String(2)))
							End If
						End If
					Case "SIT"
						AddressParts = Split(Site_As_String(2), ".")
						If UBound(AddressParts) = 3 Then
							WriteToLog("Comm-LoadSites - SITE_STRING" & AddressParts(0) & " " & AddressParts(1) & " " & AddressParts(2) & " " & AddressParts(3))
							If Not oVxD Is Nothing Then
								oVxD.Action(IO_CONTROL_CODE_ADD_IPADDR, CInt(Val(AddressParts(0))), CInt(Val(AddressParts(1))), CInt(Val(AddressParts(2))), CInt(Val(AddressParts(3))), 0, 255)
							End If
						End If
					Case "BLK"
						' Four parts are required, but only the first two are used. The first goes
						' where PRT passes 0, and the second goes where PRT passes its port
						' number.
						AddressParts = Split(Site_As_String(2), ".")
						If UBound(AddressParts) = 3 Then
							WriteToLog("Comm-LoadSites - (2) " & AddressParts(0) & " " & AddressParts(1) & " " & AddressParts(2) & " " & AddressParts(3))
							If Not oVxD Is Nothing Then
								oVxD.Action(IO_CONTROL_ADD_PROTOCOL_AND_PORT, CInt(Val(AddressParts(0))), 0, 0, 0, CInt(Val(AddressParts(1))), 255)
							End If
						End If
					Case "PRT"
						WriteToLog("Comm-LoadSites - Added Port " & Site_As_String(2))
						If Not oVxD Is Nothing Then
							oVxD.Action(IO_CONTROL_ADD_PROTOCOL_AND_PORT, 0, 0, 0, 0, CInt(Val(Site_As_String(2))), 255)
						End If
					Case "CTLBD" ' STR_IO_CONTROL_BLOCK_DRIVER
						WriteToLog("Comm-LoadSites - IO_CONTROL_BLOCK_DRIVER ", True)
						oVxD.Action(IO_CONTROL_BLOCK_DRIVER, 0, 0, 0, 0, 0, 0)
						WriteToLog("LoadSites: Blocking all", True)
					Case "CTLAD" ' STR_IO_CONTROL_CODE_ADD
						AddressParts = Split(Site_As_String(2), ".")
						WriteToLog("Comm-LoadSites - STR_IO_CONTROL_CODE_ADD")
						If Not oVxD Is Nothing And UBound(AddressParts) = 3 Then
							oVxD.Action(IO_CONTROL_CODE_ADD_IPADDR, CInt(Val(AddressParts(0))), CInt(Val(AddressParts(1))), CInt(Val(AddressParts(2))), CInt(Val(AddressParts(3))), 0, 255)
						End If
					Case "CTLRMV" ' STR_IO_CONTROL_CODE_REMOVE
						AddressParts = Split(Site_As_String(2), ".")
						WriteToLog("Comm-LoadSites - STR_IO_CONTROL_CODE_REMOVE")
						If Not oVxD Is Nothing And UBound(AddressParts) = 3 Then
							oVxD.Action(IO_CONTROL_CODE_REMOVE, CInt(Val(AddressParts(0))), CInt(Val(AddressParts(1))), CInt(Val(AddressParts(2))), CInt(Val(AddressParts(3))), 0, 0)
						End If
					Case "CTLRMA" ' STR_IO_CONTROL_CODE_REMOVE_ALL
						WriteToLog("Comm-LoadSites - STR_IO_CONTROL_CODE_REMOVE_ALL")
						If Not oVxD Is Nothing Then
							' Removing all entries is delegated to BlockVxd, which is given a
							' caller label for its own use.
							Call BlockVxd("Comm-LoadSites")
						End If
					Case "CTLDBG" ' STR_IO_CONTROL_CODE_DEBUG_MODE
						WriteToLog("Comm-LoadSites - STR_IO_CONTROL_CODE_DEBUG_MODE")
						oVxD.Action(IO_CONTROL_CODE_DEBUG_MODE, 1, 1, 1, 1, 1, 1)
					Case "CTLAA" ' STR_IO_CONTROL_ALLOW_ALL
						WriteToLog("Comm-LoadSites -  STR_IO_CONTROL_CODE_ALLOW_ALL")
						If Not oVxD Is Nothing Then
							oVxD.Action(IO_CONTROL_CODE_ALLOW_ALL, 0, 0, 0, 0, 0, 0)
							gl_ALLOW_ALL = True
						End If
						' This is set even when oVxD is Nothing. Because the value is not empty,
						' SetBlockedHours runs after the loop.
						gl_BlockedHours = "BLOCK_ALLOW_ALL_ACTIVE"
					Case "CTLFB" ' IO_CONTROL_FILTER_BY
						WriteToLog("Comm-LoadSites - IO_CONTROL_FILTER_BY")
						If Not oVxD Is Nothing Then
							oVxD.Action(IO_CONTROL_FILTER_BY, CInt(Val(Site_As_String(2))), 0, 0, 0, 0, 0)
						End If
					Case "CTLEU" ' STR_IO_CONTROL_ENABLE_URL
						WriteToLog("Comm-LoadSites - STR_IO_CONTROL_ENABLE_URL " & Site_As_String(2))
						If Not oVxD Is Nothing Then
							' The URL is matched by its text exactly as it appears in field 2.
							oVxD.EnableURL(Site_As_String(2))
						End If
					Case "CTLDU" ' STR_IO_CONTROL_DISABLE_URL
						WriteToLog("Comm-LoadSites - STR_IO_CONTROL_DISABLE_URL " & Site_As_String(2))
						If Not oVxD Is Nothing Then
							oVxD.DisableURL(Site_As_String(2))
						End If
					Case "CTLBD" 'STR_IO_CONTROL_BLOCK_DRIVER
						WriteToLog("Comm-LoadSites - STR_IO_CONTROL_BLOCK_DRIVER ", True)
						If Not oVxD Is Nothing Then
							oVxD.Action(IO_CONTROL_BLOCK_DRIVER, 0, 0, 0, 0, 0, 0)
						End If
						WriteToLog("LoadSites: Blocking all", True)
					Case "AAAP" ' STR_IO_CONTROL_ALLOW_ALL_AND_REPORT
						WriteToLog("Comm-LoadSites - STR_IO_CONTROL_ALLOW_ALL_AND_REPORT ")
						If Not oVxD Is Nothing Then
							' Sets the same gl_ALLOW_ALL flag as CTLAA, but does not change
							' gl_BlockedHours.
							oVxD.Action(IO_CONTROL_ALLOW_ALL_AND_REPORT, 0, 0, 0, 0, 0, 0)
							gl_ALLOW_ALL = True
						End If
				End Select
			End If
		Next lngI
' Reached both after the loop finishes normally and from the error handler.
ContinueLoadSites: 
		If gl_BlockedHours <> "" Then
			FrmTray.SetBlockedHours()
		End If
		
		ProgressBar.style = System.Windows.Forms.ProgressBarStyle.Continuous
		' Fills the bar even when an error stopped the loop early.
		ProgressBar.Value = ProgressBar.Maximum
		WriteToLog("(LoadSites): " & NumOfAddresses & " sites downloaded", True)
		LoadSites = blnResult
		Exit Function
		
FaultHandlerLoadSites: 
		blnResult = True
		Call ErrHnd("frmSites-LoadSites " & Err.Description)
		Resume ContinueLoadSites
		
	End Function
	
	''' <summary>
	''' Label texts come from Msg, so they follow whatever message set Msg uses.
	''' </summary>
	Private Sub frmSites_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		lblDownloading.Text = Msg(DOWNLOADING_SITES)
		lblAdresses.Text = Msg(SITES_WERE_DOWNLOADED)
	End Sub
	
	''' <summary>
	''' Element 0 of Array_Split is skipped. Records are not trimmed here, unlike in LoadSites, so
	''' surrounding spaces are kept in the stored values.
	''' </summary>
	Private Function SetupDatabase(ByVal Array_Split() As String) As Boolean
		Dim strSQL As String
		
		Dim myDataSet As New System.Data.DataSet
		Dim NewDataRow As System.Data.DataRow
		Dim myDataAdapter As System.Data.OleDb.OleDbDataAdapter
		Dim OleDbCmd As System.Data.OleDb.OleDbCommand
		
		Dim myConnection As System.Data.OleDb.OleDbConnection
		Dim commBuilder As System.Data.OleDb.OleDbCommandBuilder
		Dim I As Integer
		Dim Site_As_String() As String
		
		Try
			'// Create adapter, bind to data source
			
			myConnection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OleDb.4.0;Data Source=" & IMFPath & Application_Name & ".mdb")
			myConnection.Open()
			
			' Every existing row is deleted before new ones are inserted, so the table ends up
			' holding only this list.
			OleDbCmd = New System.Data.OleDb.OleDbCommand("delete from sites", myConnection)
			OleDbCmd.ExecuteNonQuery()
			myConnection.Close()
			
			'// Create adapter, bind to data source
			myConnection.Open()
			' The query only provides the table's schema and a target for the command builder;
			' after the delete it returns no rows.
			strSQL = "select top 1 * from sites"
			myDataAdapter = New System.Data.OleDb.OleDbDataAdapter(strSQL, myConnection)
			myDataAdapter.Fill(myDataSet)
			For I = 1 To UBound(Array_Split)
				Site_As_String = Split(Array_Split(I), "#")
				If UBound(Site_As_String) > 2 Then
					If Site_As_String(1) = "URL" Then
						NewDataRow = myDataSet.Tables(0).NewRow()
						NewDataRow.Item("URL") = Site_As_String(2)
						NewDataRow.Item("Disable") = Site_As_String(3)
						myDataSet.Tables(0).Rows.Add(NewDataRow)
					ElseIf Site_As_String(1) = "SIT" Then 
						NewDataRow = myDataSet.Tables(0).NewRow()
						NewDataRow.Item("IP") = Site_As_String(2)
						NewDataRow.Item("Disable") = Site_As_String(3)
						myDataSet.Tables(0).Rows.Add(NewDataRow)
					End If
				End If
			Next I
			' The command builder creates the INSERT command from the select query, and Update
			' uses it to write the added rows.
			commBuilder = New System.Data.OleDb.OleDbCommandBuilder(myDataAdapter)
			myDataAdapter.Update(myDataSet)
			
			myDataAdapter.Dispose()
			myDataSet.Dispose()
			commBuilder.Dispose()
			myConnection.Close()
		Catch excpt As Exception
			' On failure the error is reported and the connection is closed if it was created;
			' rows that were already deleted stay deleted.
			Call ErrHnd("frmSites-SetupDatabase " & Err.Description)
			If Not myConnection Is Nothing Then myConnection.Close()
		End Try
	End Function
End Class
