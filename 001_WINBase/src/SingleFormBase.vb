' Provides a base Windows Forms form for maintaining one master table of a DataSet. The table is
' bound through a BindingManagerBase, and a toolbar and menu drive browsing, lookup, add, edit,
' delete, cancel, save and print. A derived form must call InitDataAccessObject to supply the
' DataSet, the master table name and the IDAL object before any handler that reads BMaster runs.
' Each command handler changes actionMode and controlMode, then refreshes the status bar, the
' toolbar and the overridable hooks that derived forms implement to load, validate, enable
' controls and print. Saving goes through UpdateToDataBase, which commits the pending edit and
' passes the whole DataSet to the IDAL object.
Imports SBPIDAL
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class SingleFormBase

    ''' <summary>
    ''' Currency manager of the master table, set in InitDataAccessObject. Declared WithEvents so
    ''' BMaster_PositionChanged follows whichever manager is assigned. Navigation, status bar and
    ''' toolbar code read its Position and Count, and Position is -1 when there is no row.
    ''' </summary>
    Protected WithEvents BMaster As System.Windows.Forms.BindingManagerBase

    ''' <summary>
    ''' Supplied by InitDataAccessObject. UpdateData saves the DataSet, and GetMessage supplies the
    ''' error text when a save or the initial load fails.
    ''' </summary>
    Private DataObject As IDAL     'DAL Object
    ''' <summary>
    ''' Replaced by the derived form's DataSet in InitDataAccessObject; until then the empty
    ''' instance keeps Clear and HasChanges callable.
    ''' </summary>
    Private CurrDataSet As DataSet = New DataSet()  '被編輯的資料集
    ''' <summary>
    ''' Drives SetToolbarState and the grid's read-only rules, and moves among None, Brows, Adding,
    ''' AddingDetail, Editing and Cancel as the command handlers run.
    ''' </summary>
    Private actionMode As FormActionMode = FormActionMode.None                 '動作模式
    ''' <summary>
    ''' Open means input controls are editable and Close means read-only. SetControlEnabled reads
    ''' it, and each change of it in this class is followed by a call to RunControlEnabled.
    ''' </summary>
    Private controlMode As FormControlMode = FormControlMode.Open             '控制項模式
    ''' <summary>
    ''' Whether Add may be enabled in browse mode; it stays True unless ControlDataCount lowers it.
    ''' </summary>
    Private addBool As Boolean = True

    Public Sub New()
        MyBase.New()

        '此為 Windows Form 設計工具所需的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何建構函式程式碼

    End Sub

    ' 目前的動作模式
    Protected ReadOnly Property CurrActionMode() As FormActionMode
        Get
            ' Lets derived forms read the mode; they can change it only through ChangeActionMode
            ' and DataEditing.
            Return actionMode
        End Get
    End Property

#Region "Protected Method"

    ''' <summary>
    ''' 將不需要的按鈕隱藏
    ''' </summary>
    Protected Sub InitButtonHide(ByVal type As ButtonType)
        ' Indexes PanelBar.Controls by the enum's integer value, so each ButtonType value must
        ' equal the position of its button in PanelBar. Call this before the form loads so that
        ' InitToolBar lays out only the remaining buttons.
        Me.PanelBar.Controls(type).Visible = False
    End Sub

    ''' <summary>
    ''' 好像可以調整ToolBar Button的位置
    ''' </summary>
    Private Sub InitToolBar()
        ' j counts visible buttons only, so hiding a button shifts every later visible button left
        ' into its slot.
        Dim i, j As Integer
        Dim bn As Button
        j = 0
        For i = 0 To Me.PanelBar.Controls.Count - 1
            ' Every child of PanelBar must be a Button, or this cast throws.
            bn = CType(Me.PanelBar.Controls(i), Button)
            If bn.Visible Then
                Select Case bn.Name
                    Case "bnLookup", "bnLoad"
                        ' Example with all buttons visible and in order: Lookup at j=0 sits at 8
                        ' and Load at j=1 at 56. First at j=2 sits at 112; Prior, Next and Last
                        ' sit at 144, 176 and 208. The remaining buttons start at j=6 at 248, then
                        ' 304, and so on in 56-pixel steps.
                        bn.Left = j * 48 + 8
                    Case "bnFirst"
                        bn.Left = j * 48 + 16
                    Case "bnPrior", "bnNext", "bnLast"
                        bn.Left = 128 + (j - 3) * 32 + 16
                    Case Else
                        bn.Left = 224 + (j - 6) * 56 + 24
                End Select
                ' Stores the button's TabIndex as its ButtonType in Tag, so TabIndex order must
                ' match the enum.
                bn.Tag = CType(bn.TabIndex, ButtonType)
                j = j + 1
            End If
        Next

    End Sub

    ' 設定ToolBar按鈕狀態
    Protected Sub SetToolbarState()

        ' Each listed mode sets all twelve buttons. AddingDetail and Cancel match no case and
        ' leave the buttons as they were.
        Select Case actionMode
            Case FormActionMode.None
                bnLookup.Enabled = False
                bnLoad.Enabled = False
                bnFirst.Enabled = False
                bnPrior.Enabled = False
                bnNext.Enabled = False
                bnLast.Enabled = False
                bnAdd.Enabled = False
                bnDelete.Enabled = False
                bnCancel.Enabled = False
                bnUpdate.Enabled = False
                bnPrint.Enabled = False
                bnEdit.Enabled = False
            Case FormActionMode.Adding, FormActionMode.Editing
                bnLookup.Enabled = False
                bnLoad.Enabled = False
                If actionMode = FormActionMode.Adding Then
                    bnFirst.Enabled = False
                    bnPrior.Enabled = False
                    bnNext.Enabled = False
                    bnLast.Enabled = False
                Else
                    ' While editing, navigation follows the position. At Position 0 of 3 rows,
                    ' First and Prior are off and Next and Last are on. At Position 2, First and
                    ' Prior are on and Next and Last are off.
                    bnFirst.Enabled = (BMaster.Position <> 0)
                    bnPrior.Enabled = (BMaster.Position <> 0)
                    bnNext.Enabled = (BMaster.Position < (BMaster.Count - 1))
                    bnLast.Enabled = (BMaster.Position < (BMaster.Count - 1))
                End If
                bnAdd.Enabled = False
                bnDelete.Enabled = False
                bnCancel.Enabled = True
                bnUpdate.Enabled = True
                bnPrint.Enabled = False
                bnEdit.Enabled = False
            Case FormActionMode.Brows
                bnLookup.Enabled = True
                bnLoad.Enabled = True
                ' Add follows addBool, which ControlDataCount may have set to False.
                bnAdd.Enabled = addBool ' 依需求輸入移動狀態
                ' Nothing means InitDataAccessObject has not run, and -1 means there is no current
                ' row. In either case only Lookup, Load, Print and, per addBool, Add stay usable.
                If (BMaster Is Nothing OrElse BMaster.Position = -1) Then
                    bnFirst.Enabled = False
                    bnPrior.Enabled = False
                    bnNext.Enabled = False
                    bnLast.Enabled = False
                    bnDelete.Enabled = False
                    bnEdit.Enabled = False
                Else
                    bnFirst.Enabled = (BMaster.Position <> 0)
                    bnPrior.Enabled = (BMaster.Position <> 0)
                    bnNext.Enabled = (BMaster.Position < (BMaster.Count - 1))
                    bnLast.Enabled = (BMaster.Position < (BMaster.Count - 1))
                    bnDelete.Enabled = True
                    bnEdit.Enabled = True
                End If
                bnCancel.Enabled = False
                bnUpdate.Enabled = False
                bnPrint.Enabled = True
        End Select

    End Sub

#End Region

    '設定新增/刪除/...Item的快速鍵
    Private Sub SetupMyItem()
        ' Ctrl+A, E, D, Z, S and P belong to the six menu items that mAdd_Click forwards to the
        ' toolbar buttons.
        mAdd.Shortcut = Shortcut.CtrlA
        mAdd.ShowShortcut = True
        mEdit.Shortcut = Shortcut.CtrlE
        mEdit.ShowShortcut = True
        mDelete.Shortcut = Shortcut.CtrlD
        mDelete.ShowShortcut = True
        mCancel.Shortcut = Shortcut.CtrlZ
        mCancel.ShowShortcut = True
        mUpdate.Shortcut = Shortcut.CtrlS
        mUpdate.ShowShortcut = True
        mPrint.Shortcut = Shortcut.CtrlP
        mPrint.ShowShortcut = True
    End Sub

    '當此視窗被載入時  , 啟動ToolBar、載入資料、設定形成顯示
    Private Sub SingleFormBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Layout runs first, so buttons hidden earlier by InitButtonHide are already excluded.
        InitToolBar()   '起動ToolBar
        Try
            RunLoadData() '執行子視窗載入 Record 工作?
        Catch ex As System.Net.Sockets.SocketException
            FormAutoClose("無法與伺服器主機電腦連線，請確認主機電腦服務正常啟用。")
            Exit Sub
        Catch ex As System.Runtime.Remoting.RemotingException
            FormAutoClose("無法取得伺服器主機電腦的服務")
            Exit Sub
        Catch ex As SystemException
            ' Any other system failure shows the data object's message and then the exception
            ' text, leaving the toolbar as the designer set it.
            Dim message As String = DataObject.GetMessage(True)
            MessageBox.Show(message, "存檔錯誤", MessageBoxButtons.OK, MessageBoxIcon.Information)
            MessageBox.Show(ex.Message, "訊息Base")
            Exit Sub
        End Try

        '設定工具列按鈕
        SetToolbarState()  '設定ToolBar 狀態(Master)
        SetStatusBarText() '設定statusBar Text
        ' The form opens read-only; Add or Edit later switch controlMode to Open.
        controlMode = FormControlMode.Close 'DataGrid 唯讀
        RunControlEnabled() '設定DataGrid
        SetupMyItem() '設定新增/刪除/...Item的快速鍵
        Me.Location = New Point(0, 0) '設定視窗位置
    End Sub

    ' 顯示訊息然後3秒自動關閉
    Private Sub FormAutoClose(ByVal messageText As String)
        ' Disabling the form blocks further input. The modal message must be dismissed before
        ' Timer1 starts, and its first Tick closes the form.
        Me.Enabled = False
        MessageBox.Show(messageText & vbCrLf & "程式即將自動關閉 !!", "系統中斷", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Me.Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Close() '關閉此視窗
    End Sub

    '設定在position改變時的動作與資料地格子的狀態
    Private Sub BMaster_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BMaster.PositionChanged
        ' Fires for navigation, AddNew, RemoveAt and reloads alike, and passes each change to the
        ' derived hook.
        BindingManager_PositionChanged()
    End Sub

    '將menu Item 的點選動作連結到ToolBar Button的Click事件
    Private Sub mAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mAdd.Click, mEdit.Click, mDelete.Click, mCancel.Click, mUpdate.Click, mPrint.Click
        ' MenuItem.Index is the item's position in its parent menu, so the six items must stay in
        ' the order Add, Edit, Delete, Cancel, Update, Print. Focusing the button first moves
        ' focus off the data-entry control, as a real click would.
        Select Case CType(sender, MenuItem).Index
            Case 0
                Me.bnAdd.Focus()
                bnAdd_Click(sender, e)
            Case 1
                Me.bnEdit.Focus()
                bnEdit_Click(sender, e)
            Case 2
                Me.bnDelete.Focus()
                bnDelete_Click(sender, e)
            Case 3
                Me.bnCancel.Focus()
                bnCancel_Click(sender, e)
            Case 4
                Me.bnUpdate.Focus()
                bnUpdate_Click(sender, e)
            Case 5
                Me.bnPrint.Focus()
                bnPrint_Click(sender, e)
        End Select

    End Sub

    Private Sub SingleFormBase_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    '當按下搜尋按鈕時
    Private Sub bnLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnLookup.Click
        ' Clearing first makes the lookup result replace the current rows instead of adding to
        ' them. Unlike Load, this handler leaves actionMode unchanged.
        CurrDataSet.Clear()   '將資料集資料清空
        ' Lookup
        RunLookupData() '執行搜尋資料的工作?
        ' Ends any edit left open by the fill before Count is read.
        BMaster.EndCurrentEdit()  '終止編輯情況
        If BMaster.Count = 0 Then
            MessageBox.Show("目前無符合條件的資料", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' SetStatusBarText
        SetStatusBarText()    '設定狀態列的文字

        ' SetToolbarState
        SetToolbarState()    '設定ToolBar 狀態

        ' SetControlState
        SetControlState(sender)    '設定Form 中每一個子控制項的狀態
    End Sub

    ' 當按下載入按鈕時
    Private Sub bnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnLoad.Click
        CurrDataSet.Clear()   '將資料集資料清空
        ' LoadData
        RunLoadData()  '執行載入資料的工作?
        BMaster.EndCurrentEdit()  '終止編輯情況
        If BMaster.Count = 0 Then
            MessageBox.Show("目前無符合條件的資料", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' SetStatusBarText
        SetStatusBarText()
        ' Browse mode is set after the reload so that SetToolbarState enables navigation for the
        ' new rows.
        actionMode = FormActionMode.Brows

        ' SetToolbarState
        SetToolbarState()

        ' SetControlState
        SetControlState(sender)
    End Sub

    ' 當按下第一筆資料按鈕時
    Private Sub bnFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnFirst.Click
        ' ChangeConfirm first saves, discards or keeps unsaved changes. A False result leaves the
        ' record and mode as they are; the other navigation buttons use the same guard.
        If Not ChangeConfirm() Then Exit Sub

        ' MoveFirst
        BMaster.Position = 0
        ' SetStatusBarText
        SetStatusBarText()

        ' SetToolbarState
        SetToolbarState()

        ' SetControlState
        SetControlState(sender)
    End Sub

    ' 按下上一筆資料按鈕
    Private Sub bnPrior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnPrior.Click
        If Not ChangeConfirm() Then Exit Sub
        ' MovePrior
        If BMaster.Position <> 0 Then
            BMaster.Position -= 1
            ' SetStatusBarText
            SetStatusBarText()

            ' SetToolbarState
            SetToolbarState()

            ' SetControlState
            SetControlState(sender)
        End If
    End Sub

    ' 當按下下一筆資料按鈕
    Private Sub bnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnNext.Click
        If Not ChangeConfirm() Then Exit Sub
        ' MoveNext
        If BMaster.Position <> BMaster.Count Then
            BMaster.Position += 1
            ' SetStatusBarText
            SetStatusBarText()

            ' SetToolbarState
            SetToolbarState()

            ' SetControlState
            SetControlState(sender)
        End If
    End Sub

    ' 當按下最後一筆資料按鈕
    Private Sub bnLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnLast.Click
        If Not ChangeConfirm() Then Exit Sub
        ' MoveLast
        BMaster.Position = BMaster.Count
        ' SetStatusBarText
        SetStatusBarText()

        ' SetToolbarState
        SetToolbarState()

        ' SetControlState
        SetControlState(sender)
    End Sub

    ' 當按下新增資料按鈕
    Private Sub bnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnAdd.Click
        Try
            ' BeginAdd
            BMaster.EndCurrentEdit()
            ' Any pending edit is committed above; AddNew then appends a blank row and moves
            ' Position onto it, which raises BMaster_PositionChanged.
            BMaster.AddNew()
            RunAfterAdd() '執行新增後的工作
            ' SetStatusBarText
            SetStatusBarText("資料新增中...")

            ' Change Action the mode to Adding
            actionMode = FormActionMode.Adding

            ' Change Control Open
            controlMode = FormControlMode.Open
            RunControlEnabled() 'SET grid enabled and Control Open.

            ' SetToolbarState
            SetToolbarState()

            ' SetControlState
            SetControlState(sender)
        Catch ex As SystemException
            ' Any failure while starting the add is shown in full, and the mode falls back to
            ' Brows.
            MessageBox.Show(ex.ToString(), "新增記錄發生錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            actionMode = FormActionMode.Brows
        End Try
    End Sub

    ' 當按下修改記錄按鈕
    Private Sub bnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnEdit.Click
        DataEditing()   ' 將Form 進入 Editing Mode
    End Sub

    ' 當按下刪除記錄按鈕
    Private Sub bnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnDelete.Click
        ' With no rows there is nothing to remove.
        If BMaster.Count <= 0 Then Exit Sub

        If MessageBox.Show("確定刪除本筆記錄嗎?", "刪除確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' A False result from RunBeforeDelete keeps the row; SetToolbarState still runs
            ' afterwards.
            If RunBeforeDelete() Then
                ' BeginDelete
                Dim i As Integer = BMaster.Position
                ' Position is saved first so it can be restored if the save fails. RemoveAt only
                ' deletes the row inside the DataSet; UpdateToDataBase then sends the deletion.
                BMaster.RemoveAt(BMaster.Position)
                If UpdateToDataBase() Then
                    ' UpdateDatabase
                    SetStatusBarText("刪除資料完成")

                    ' Change Action the mode to Brows
                    actionMode = FormActionMode.Brows  'UpdateToDataBase().>SetToolBarState.> BindingManager_PositionChanged 需要

                Else
                    ' On a failed save the deletion is rolled back. RejectChanges restores the
                    ' deleted row, any error from it is ignored, and Position returns to the row's
                    ' old index.
                    BMaster.CancelCurrentEdit()
                    Try
                        CurrDataSet.RejectChanges()
                    Catch ex As SqlException '取消資料in DataSet
                    Catch ex As Exception
                    End Try
                    BMaster.Position = i
                End If

                ' SetControlState
                SetControlState(sender)
            End If

            SetToolbarState()
        End If
    End Sub

    ' 取消鍵被按下時
    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        ' In AddingDetail the current master row is removed and the DataSet is passed to
        ' UpdateData, so the removal is written out rather than rejected. Otherwise,
        ' CancelCurrentEdit drops the row's pending edit and RejectChanges undoes every unsaved
        ' change, including a row added by Add.
        If actionMode = FormActionMode.AddingDetail Then
            BMaster.RemoveAt(BMaster.Position)
            DataObject.UpdateData(CurrDataSet)
        Else
            ' Change Action the mode to Cancel
            actionMode = FormActionMode.Cancel

            ' BMaster EndCurrentEdit
            BMaster.CancelCurrentEdit()

            ' Set Data reject
            CurrDataSet.RejectChanges()
        End If
        ' Change Control Close
        controlMode = FormControlMode.Close
        RunControlEnabled()

        ' After Cancel Change Action the mode
        If Me.BMaster.Count > 0 Then
            actionMode = FormActionMode.Brows
        Else
            ' When no rows remain, the mode drops to None and data is reloaded. Unless the
            ' RunLoadData override sets a mode (InitDataAccessObject sets Brows), SetToolbarState
            ' below then disables every button.
            actionMode = FormActionMode.None
            RunLoadData() '執行載入資料工作?
        End If

        ' SetStatusBarText
        SetStatusBarText()

        ' SetToolbarState
        SetToolbarState()

        ' SetControlState
        SetControlState(sender)

        ' Gives derived forms a hook after the form has returned to browse or empty state.
        RunAfterUpdate()

    End Sub

    ' 當按下更新資料按鈕
    Private Sub bnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnUpdate.Click
        ' Only the first relation is checked, and only when the DataSet also has a table whose
        ' name equals that relation's name. The master row is taken from Tables(0) at
        ' BMaster.Position, so Tables(0) must be the master table, with rows in binding order.
        If CurrDataSet.Relations.Count >= 1 Then
            Dim RelationName As String
            RelationName = CurrDataSet.Relations(0).RelationName
            If (Not CurrDataSet.Tables(RelationName) Is Nothing) Then
                If CurrDataSet.Tables(0).Rows(BMaster.Position).GetChildRows(RelationName).Length <= 0 Then
                    ' Yes saves the master without detail rows, No abandons the entry through
                    ' bnCancel_Click, and Cancel returns to editing with nothing saved.
                    Select Case MessageBox.Show("明細資料尚未輸入，是否確定要儲存？" & ControlChars.Cr + ControlChars.Lf + "要儲存請按【是】；不儲存請按【否】；取消再輸入請按【取消】", "訊息", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        Case DialogResult.Cancel
                            Exit Sub
                        Case DialogResult.No
                            bnCancel_Click(sender, e)
                            Exit Sub
                    End Select
                End If
            End If
        End If

        ' RunBeforeModify
        RunBeforeModify()

        ' Check
        If BeforeUpdateToDataBase() Then
            ' UpdateDatabase
            If UpdateToDataBase Then
                ' After Update Change Action the mode
                Select Case actionMode
                    ' After a new record is saved, the user may chain another Add. bnAdd_Click
                    ' then sets Adding again, so the switch to Brows below is skipped.
                    Case FormActionMode.AddingDetail, FormActionMode.Adding
                        If MessageBox.Show("是否繼續新增資料？", "訊息", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            bnAdd_Click(sender, e)
                            Exit Sub
                        End If
                End Select
                ' Status and mode change only when the save succeeded. SetControlState sees Brows
                ' while controlMode is still Open, until RunControlEnabled closes the controls.
                SetStatusBarText("更新資料完成")
                actionMode = FormActionMode.Brows

                ' SetControlState
                SetControlState(sender)
                ' Change Control Close
                controlMode = FormControlMode.Close

                ' SetControlState Disable
                RunControlEnabled()
            End If
            ' Runs even after a failed save, which leaves Adding or Editing in place so Cancel and
            ' Update stay enabled.
            SetToolbarState()

        End If
    End Sub

    ' 當按下列印按鈕
    Private Sub bnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnPrint.Click
        ' RunPrintReport
        RunPrintReport()
    End Sub

#Region "Help Method For SetStatusBarText"
    ' 設定狀態列顯示
    Private Sub SetStatusBarText()
        SetStatusBarText(Nothing)
    End Sub
    Private Sub SetStatusBarText(ByVal status As String)
        ' Nothing means the default Ready text. Positions are shown one-based, so Position 2 of
        ' Count 5 reads 3 and 5, and an empty list at Position -1 reads 0 and 0.
        If status Is Nothing Then status = "Ready"

        Me.StatusBarPanelStatus.Text = status
        ' Before InitDataAccessObject there is no manager, so only the status text is set.
        If BMaster Is Nothing Then Exit Sub
        Me.StatusBarPanelPosition.Text = (BMaster.Position + 1).ToString
        Me.StatusBarPanelTotalRow.Text = BMaster.Count.ToString
    End Sub
#End Region

#Region "Help Method For SetControlEnabled"

    ' 設定Container中輸入欄位所有子控制項的狀態
    Protected Sub SetControlEnabled(ByRef sender As System.Windows.Forms.Control)
        ' Only direct children of the container are visited, and matching is by exact type name,
        ' so subclasses of these controls are skipped. Open enables ComboBox and DateTimePicker
        ' and makes TextBox editable; Close does the reverse.
        Dim ctl As Object
        For Each ctl In sender.Controls
            Select Case ctl.GetType.Name
                Case "ComboBox", "DateTimePicker"
                    ctl.enabled = (controlMode = FormControlMode.Open)
                Case "TextBox"
                    ctl.readonly = Not (controlMode = FormControlMode.Open)
            End Select
        Next
    End Sub

    ' 設定DataGrid 欄位狀態
    Protected Sub SetControlEnabled(ByRef grid As System.Windows.Forms.DataGrid)
        ' A new master record gets a disabled, read-only grid whatever controlMode is.
        ' TableStyles(0) must exist.
        If actionMode = FormActionMode.Adding Then
            grid.TableStyles(0).ReadOnly = True
            grid.Enabled = False
        Else
            grid.TableStyles(0).ReadOnly = Not (controlMode = FormControlMode.Open)
            grid.Enabled = controlMode = FormControlMode.Open

            Dim column As DataGridColumnStyle
            Dim mappingName As String
            ' 明細檔的品名與單位欄在編輯與新增時不能夠修改
            For Each column In grid.TableStyles(0).GridColumnStyles
                mappingName = column.MappingName.ToLower
                Select Case mappingName
                    Case "productname", "unit"
                        ' productname and unit stay read-only in Editing and AddingDetail even
                        ' when controlMode is Open. In other modes the column flag is False, so
                        ' editing depends on the table style and the grid's Enabled set above.
                        column.ReadOnly = (actionMode = FormActionMode.Editing) Or _
                                          (actionMode = FormActionMode.Adding) Or _
                                          (actionMode = FormActionMode.AddingDetail)
                    Case Else
                        column.ReadOnly = Not (controlMode = FormControlMode.Open)
                End Select
            Next
        End If

        '設定DataGrid header font color
        SetGridHeaderForeColor(grid)

    End Sub

    '取得不同物件時  , 設定DataGrid header font color 時, 指定不同顏色
    Private Sub SetGridHeaderForeColor(ByRef grid As DataGrid)
        ' Called after Enabled is set, so the header color matches the grid: ControlText when
        ' enabled, DimGray when disabled, applied to every table style.
        Dim color As Color = If(grid.Enabled, SystemColors.ControlText, Color.DimGray)
        Dim style As DataGridTableStyle
        For Each style In grid.TableStyles
            style.HeaderForeColor = color
        Next
    End Sub
#End Region

#Region "Help Method for Add and Delete Detail Record"

    ' ChangeActionMode
    Protected Sub ChangeActionMode()
        ' Only Adding moves to AddingDetail. That mode makes Cancel remove the row through
        ' UpdateData, and lets Update still offer to continue adding.
        If actionMode = FormActionMode.Adding Then
            actionMode = FormActionMode.AddingDetail
        End If
    End Sub

#End Region

#Region "Help Method for Form Initalization"

    Protected Sub InitDataAccessObject(ByRef DataSet As DataSet, ByVal TableNo As String, ByRef DALObject As IDAL)
        ' Single-table overload; it passes Nothing as the detail table name.
        InitDataAccessObject(DataSet, TableNo, Nothing, DALObject)
    End Sub

    ''' <summary>
    ''' BindingContext returns the currency manager for the master table, which becomes BMaster. The
    ''' ColumnChanged subscription lets Column_Changed switch to Editing when a loaded value
    ''' changes, and the mode starts at Brows.
    ''' </summary>
    Protected Sub InitDataAccessObject(ByRef DataSet As DataSet, ByVal MasterTable As String, ByVal DetailTable As String, ByRef DALObject As IDAL)
        Me.CurrDataSet = DataSet
        Me.DataObject = DALObject
        BMaster = Me.BindingContext(Me.CurrDataSet, MasterTable)
        AddHandler Me.CurrDataSet.Tables(MasterTable).ColumnChanged, AddressOf Column_Changed
        actionMode = FormActionMode.Brows
    End Sub

    ''' <summary>
    ''' Only direct child TextBoxes, matched by exact type name, get the GotFocus handler, so nested
    ''' containers need their own call.
    ''' </summary>
    Protected Sub SetTextBoxSelectionLength(ByRef sender As Windows.Forms.Control)
        Dim controlObject As Control
        For Each controlObject In sender.Controls
            If controlObject.GetType.Name = "TextBox" Then
                AddControlGotFocusEvent(controlObject)
            End If
        Next
    End Sub

    Private Sub Control_TextBoxGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' InStr returns 0 when the name has no Date, and then the whole text is selected.
        ' Otherwise the two characters starting at index 8 are selected.
        If InStr(CStr(sender.name), "Date") = 0 Then
            sender.SelectionStart = 0
            sender.SelectionLength = sender.Text.Length
        Else
            sender.SelectionStart = 8
            sender.SelectionLength = 2
        End If
    End Sub

    Private Sub AddControlGotFocusEvent(ByRef sender As Windows.Forms.Control)
        AddHandler sender.GotFocus, AddressOf Control_TextBoxGotFocus
    End Sub

    Protected Sub SetGridUIFormat(ByRef grid As System.Windows.Forms.DataGrid)
        ' Sets the grid palette and fonts, then repeats the main colors on every table style,
        ' because table styles carry their own colors. SetGridHeaderForeColor later replaces the
        ' DimGray header color while the grid is enabled.
        grid.AlternatingBackColor = Color.Lavender
        grid.BackColor = Color.WhiteSmoke
        grid.BackgroundColor = Color.WhiteSmoke
        grid.CaptionBackColor = Color.AliceBlue
        grid.CaptionFont = New Font("Tahoma", 8.0!)
        grid.CaptionForeColor = Color.Brown
        grid.Font = New Font("Tahoma", 8.0!)
        grid.ForeColor = Color.MidnightBlue
        grid.GridLineColor = Color.Gainsboro
        grid.GridLineStyle = DataGridLineStyle.None
        grid.HeaderBackColor = Color.LightSteelBlue
        grid.HeaderFont = New Font("Tahoma", 8.0!, FontStyle.Bold)
        grid.HeaderForeColor = Color.DimGray
        grid.LinkColor = Color.Teal
        grid.ParentRowsBackColor = Color.Gainsboro
        grid.ParentRowsForeColor = Color.MidnightBlue
        grid.SelectionBackColor = Color.CadetBlue
        grid.SelectionForeColor = Color.WhiteSmoke

        Dim style As DataGridTableStyle
        For Each style In grid.TableStyles
            style.AlternatingBackColor = Color.Lavender
            style.GridLineColor = Color.Lavender
            style.HeaderBackColor = Color.LightSteelBlue
            style.HeaderForeColor = Color.DimGray
            style.SelectionBackColor = Color.CadetBlue
        Next
    End Sub

#End Region

#Region "Help Method for Change Action mode & handle RelationColumn Changed Event"

    ' 當按下修改時的工作
    Protected Sub DataEditing()
        ' Change Action the mode to Editing
        actionMode = FormActionMode.Editing

        ' SetToolbarState
        SetToolbarState()

        ' SetStatusBarText
        SetStatusBarText("資料修改中...")

        ' Change Control Open
        controlMode = FormControlMode.Open
        ' The mode is switched first, so SetToolbarState enables Cancel and Update and the grid
        ' rules in RunControlEnabled see Editing.
        RunControlEnabled() 'SET grid enabled and Control Open.
    End Sub

    ' 當在編輯模式時Add and drop delete 則編輯模式
    Private Sub Column_Changed(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' A real change of a loaded record's value switches the form to Editing; a new record has no
        ' Original version, so adding stays adding.
        If actionMode <> FormActionMode.Editing AndAlso e.Row.HasVersion(DataRowVersion.Original) AndAlso Not Object.Equals(e.Row(e.Column, DataRowVersion.Original), e.ProposedValue) Then
            ' Example: for a loaded row whose original value is 5, a proposed 5 does nothing and a
            ' proposed 6 enters Editing. Object.Equals also treats two DBNull values as equal.
            ' Once in Editing, later changes skip this call.
            DataEditing()
        End If
    End Sub
#End Region

#Region "Help Method for Update DataSet and Check Change or Not"

    ' UpdateToDataBase
    Private Function UpdateToDataBase() As Boolean
        ' Returns True when there was nothing to save or the save succeeded, and False after
        ' showing an error.
        Dim ColumnID As String
        Dim i, j As Integer
        Try
            ' Committing the current edit can raise NoNullAllowedException when a required column
            ' is left empty.
            BMaster.EndCurrentEdit()
            If Not CurrDataSet.HasChanges Then
                Return True
            End If
        Catch errEx As System.Data.NoNullAllowedException
            ' The column name is the text between the first two single quotes of the message. For
            ' Column 'Qty' does not allow nulls, i points just after the first quote, j at the
            ' second, and Substring yields Qty.
            i = errEx.Message.IndexOf("'"c) + 1
            j = errEx.Message.IndexOf("'"c, i)
            ColumnID = errEx.Message.Substring(i, j - i)
            ShowMessageNoNullAllowed(ColumnID)
            Return False
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "編輯錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        ' The whole DataSet goes to the data object. On failure its message text is shown and
        ' False is returned.
        If DataObject.UpdateData(CurrDataSet) Then
            MessageBox.Show("資料更新完成!", "訊息", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        Else
            Dim message As String = DataObject.GetMessage(True)
            MessageBox.Show(message, "存檔錯誤", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
    End Function

    Private Function ChangeConfirm() As Boolean
        Dim i As Integer
        ' Commits the control edits first so that HasChanges sees them.
        BMaster.EndCurrentEdit()
        If CurrDataSet.HasChanges Then
            i = MessageBox.Show("目前資料已經改變, 是否先儲存異動資料?", "訊息", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Select Case i
                Case DialogResult.Yes
                    ' Yes runs the same pre-save hook as Update and allows the move only if the
                    ' save worked. No discards all unsaved changes. Cancel, or any other answer,
                    ' stops the move.
                    RunBeforeModify()
                    If UpdateToDataBase() Then
                        BMaster.EndCurrentEdit()
                        Return True
                    Else
                        Return False
                    End If
                Case DialogResult.No
                    CurrDataSet.RejectChanges()
                    Return True
                Case DialogResult.Cancel
                    Return False
            End Select
            Return False
        End If
        Return True
    End Function
#End Region

#Region "Help Method for Control Data Count"

    Protected Sub ControlDataCount()

        Dim dataObj As New SBPDAL.DataObject()
        Dim objSY150 As New SBPDAL.SY150()
        ' Without a valid register code, Add is allowed only while the count is at most 1000: 1000
        ' keeps it enabled and 1001 disables it. The result is kept in addBool so later
        ' SetToolbarState calls in Brows follow it.
        If Not objSY150.CheckRegisterCode() Then
            addBool = objSY150.DataCount() <= 1000
        Else
            addBool = True
        End If

        bnAdd.Enabled = addBool
    End Sub

#End Region

#Region "Virtual Function"

    '設定直接與此物件相連的物件?   
    Protected Overridable Sub SetControlState(ByVal sender As Object)
    End Sub

    ' 執行新增紀錄後的工作
    Protected Overridable Sub RunAfterAdd()
    End Sub

    ' 執行載入資料工作?
    Protected Overridable Sub RunLoadData()
    End Sub

    '執行搜尋資料的工作?
    Protected Overridable Sub RunLookupData()
    End Sub

    '執行列印的工作?
    Protected Overridable Sub RunPrintReport()
    End Sub

    '執行修改前的工作?
    Protected Overridable Sub RunBeforeModify()
    End Sub

    '執行修改後的工作?
    Protected Overridable Sub RunAfterUpdate()
    End Sub

    '執行刪除前的工作?
    Protected Overridable Function RunBeforeDelete() As Boolean
        ' Returning False cancels the delete before the row is removed.
        Return True
    End Function


    ' Set 欄位的狀態 -(所有欄位都呈唯讀/可修改狀態)
    Protected Overridable Sub RunControlEnabled()
    End Sub

    ' Send Data Update To DataBase
    Protected Overridable Function BeforeUpdateToDataBase() As Boolean
        ' Returning False stops bnUpdate before anything is sent, and the form stays in its
        ' current mode.
        Return True
    End Function

    ' 當此視窗的位置改變時 要改變輸入欄位或按鈕的狀態
    Protected Overridable Sub BindingManager_PositionChanged()
    End Sub

    '顯示訊息
    Protected Overridable Sub ShowMessageNoNullAllowed(ByVal ColumnID As String)
        ' Receives the column name parsed in UpdateToDataBase.
        MessageBox.Show(ColumnID & " 尚未輸入", "編輯錯誤", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    '顯示錯誤訊息
    Protected Overridable Sub ShowErrorMessage(ByVal errMessage As String)
        MessageBox.Show(errMessage, "編輯錯誤", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region
End Class
