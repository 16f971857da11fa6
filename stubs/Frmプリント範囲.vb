' Stand-in for the maker's Frmプリント範囲 library (the print-range screen), which is not to be had.
' Lays out the items, check and radio groups of the definition the program hands in, with a header
' panel (CntHP) and a function-key panel (CntFP), and raises the program's events at each step.
Namespace Frmプリント範囲

    Public Class mFrmプリント範囲
        Inherits Form

        Public Structure 項目
            Public mstrName As String
            Public mintFlag As Integer
            Public mintKey As Integer
            Public mintPosX As Integer
            Public mintPosY As Integer
            Public mintIndex As Integer
            Public mintTabStop As Integer
            Public mintHome As Integer
            Public mintOrder As Integer
            Public mintNoteFlag As Integer
            Public mstrNoteContents As String
            Public mintToTxtFlag As Integer
            Public mlngInitFrom As Long
            Public mlngInitTo As Long
            Public mintNnsMaxByte As Integer
            Public mintCopyFlag As Integer
            Public mstrMemo1 As String
            Public mstrMemo2 As String
        End Structure

        Public Structure チェックボックス項目
            Public mintFlag As Integer
            Public mstrGbxNm As String
            Public mintLocationX As Integer
            Public mintLocationY As Integer
            Public mintSizeWidth As Integer
            Public mintSizeHeight As Integer
            Public mblnchkNm1Flag As Boolean
            Public mintchkNm1_X As Integer
            Public mintchkNm1_Y As Integer
            Public mstrchkNm1 As String
            Public mblnchkNm1_Chk As Boolean
            Public mblnchkNm2Flag As Boolean
            Public mintchkNm2_X As Integer
            Public mintchkNm2_Y As Integer
            Public mstrchkNm2 As String
            Public mblnchkNm2_Chk As Boolean
            Public mblnchkNm3Flag As Boolean
            Public mintchkNm3_X As Integer
            Public mintchkNm3_Y As Integer
            Public mstrchkNm3 As String
            Public mblnchkNm3_Chk As Boolean
            Public mblnchkNm4Flag As Boolean
            Public mintchkNm4_X As Integer
            Public mintchkNm4_Y As Integer
            Public mstrchkNm4 As String
            Public mblnchkNm4_Chk As Boolean
            Public mblnchkNm5Flag As Boolean
            Public mintchkNm5_X As Integer
            Public mintchkNm5_Y As Integer
            Public mstrchkNm5 As String
            Public mblnchkNm5_Chk As Boolean
            Public mblnchkNm6Flag As Boolean
            Public mintchkNm6_X As Integer
            Public mintchkNm6_Y As Integer
            Public mstrchkNm6 As String
            Public mblnchkNm6_Chk As Boolean
        End Structure

        Public Structure Command項目
            Public mstrConnand As String
        End Structure

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public gudt項目Data() As 項目
        Public gudtチェックボックス項目Data() As チェックボックス項目
        Public gudtラジオボックス項目Data() As チェックボックス項目
        Public gudtCommandData() As Command項目

        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public glngIni担当者 As Long
        Public gdtbTenpo As New DataTable
        Public mstr画面定義_File As String
        Public PblnRbn2_Date_Syori As Boolean
        ''' <summary>True while focus moves back (Shift+Tab), so the Lost handler skips its checks.</summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>Enabled state of keys 1-24 (F1-F12, Shift+F1-F12): the function panel's own.</summary>
        Public ReadOnly Property Fkey As Boolean()
            Get
                Return CntFP.Fkey
            End Get
        End Property

        Public CntHP As New CntHeader
        Public CntFP As New CntFunction

        Public txt店舗From As New TextBox, txt店舗To As New TextBox
        Public cbo店舗From As New ComboBox, cbo店舗To As New ComboBox
        Public lbl店舗から As New Label, lbl店舗NmTo As New Label
        Public txt年月From As New TextBox
        Public txt日付From As New TextBox, txt日付To As New TextBox
        Public cbo日付From As New DateTimePicker
        Public txt仕入先From As New TextBox, txt仕入先To As New TextBox
        Public lbl仕入先 As New Label
        Public txtレポートFrom As New TextBox
        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8 As CheckBox
        Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8 As CheckBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8 As RadioButton
        Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8 As RadioButton
        Public rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8 As RadioButton
        Public gbox_rbn_3 As New GroupBox

        Private Const C_店舗 As Integer = 1, C_年月 As Integer = 2, C_日付 As Integer = 3

        ''' <summary>From and To box of each item; the control number of item n is 2n-1 and 2n.</summary>
        Private ReadOnly mtxtFrom As New Dictionary(Of Integer, TextBox)
        Private ReadOnly mtxtTo As New Dictionary(Of Integer, TextBox)
        Private ReadOnly mlbl項目 As New Dictionary(Of Integer, Label)
        Private ReadOnly mstrInit As New Dictionary(Of TextBox, String)

        ''' <summary>The month box; focus lands here when the store box is not in use.</summary>
        Public ReadOnly Property txt年月日From As TextBox
            Get
                Return txt年月From
            End Get
        End Property

        Public Sub New()
            Me.Text = " "
            Me.ClientSize = New Size(1024, 720)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.KeyPreview = True
            Me.Font = New Font("IPAGothic", 11.0!, FontStyle.Regular, GraphicsUnit.Pixel)
            CntHP.Dock = DockStyle.Top
            CntFP.Dock = DockStyle.Bottom
            Controls.Add(CntHP)
            Controls.Add(CntFP)
            AddHandler CntFP.FunctionClick, AddressOf subKey
            mtxtFrom(C_店舗) = txt店舗From : mtxtTo(C_店舗) = txt店舗To
            mtxtFrom(C_年月) = txt年月From
            mtxtFrom(C_日付) = txt日付From : mtxtTo(C_日付) = txt日付To
            mtxtFrom(7) = txt仕入先From : mtxtTo(7) = txt仕入先To
            mtxtFrom(14) = txtレポートFrom
            mlbl項目(7) = lbl仕入先
            chk1_1 = New CheckBox : chk1_2 = New CheckBox : chk1_3 = New CheckBox : chk1_4 = New CheckBox
            chk1_5 = New CheckBox : chk1_6 = New CheckBox : chk1_7 = New CheckBox : chk1_8 = New CheckBox
            chk2_1 = New CheckBox : chk2_2 = New CheckBox : chk2_3 = New CheckBox : chk2_4 = New CheckBox
            chk2_5 = New CheckBox : chk2_6 = New CheckBox : chk2_7 = New CheckBox : chk2_8 = New CheckBox
            rbn1_1 = New RadioButton : rbn1_2 = New RadioButton : rbn1_3 = New RadioButton : rbn1_4 = New RadioButton
            rbn1_5 = New RadioButton : rbn1_6 = New RadioButton : rbn1_7 = New RadioButton : rbn1_8 = New RadioButton
            rbn2_1 = New RadioButton : rbn2_2 = New RadioButton : rbn2_3 = New RadioButton : rbn2_4 = New RadioButton
            rbn2_5 = New RadioButton : rbn2_6 = New RadioButton : rbn2_7 = New RadioButton : rbn2_8 = New RadioButton
            rbn3_1 = New RadioButton : rbn3_2 = New RadioButton : rbn3_3 = New RadioButton : rbn3_4 = New RadioButton
            rbn3_5 = New RadioButton : rbn3_6 = New RadioButton : rbn3_7 = New RadioButton : rbn3_8 = New RadioButton
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            sub店舗_Load()
            glngIni担当者 = CLng(Val(gobjCommDB.Xml初期設定.Xml担当者))
            For intI As Integer = 1 To UBound(gudt項目Data)
                If gudt項目Data(intI).mintFlag = 1 Then sub項目_Layout(intI)
            Next
            sub群_Layout(gudtチェックボックス項目Data, 1, {chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8}, New GroupBox)
            sub群_Layout(gudtチェックボックス項目Data, 2, {chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8}, New GroupBox)
            sub群_Layout(gudtラジオボックス項目Data, 1, {rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8}, New GroupBox)
            sub群_Layout(gudtラジオボックス項目Data, 2, {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8}, New GroupBox)
            sub群_Layout(gudtラジオボックス項目Data, 3, {rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8}, gbox_rbn_3)
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        ''' <summary>Disposes the windows it owns (under Mono each message box), so no finalizer of theirs runs after the program ends.</summary>
        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            For Each frm As Form In OwnedForms
                frm.Dispose()
            Next
            MyBase.OnFormClosed(e)
        End Sub

        ''' <summary>The stores of the settings' company into gdtbTenpo and both store lists.</summary>
        Private Sub sub店舗_Load()
            gdtbTenpo = mcnnMate.Table("SELECT CD, NM FROM TENPO WHERE KAISYA = @p0 ORDER BY CD", CInt(Val(gobjCommDB.Xml初期設定.Xml会社)))
            gdtbTenpo.PrimaryKey = {gdtbTenpo.Columns("CD")}
            For Each cbo As ComboBox In {cbo店舗From, cbo店舗To}
                cbo.DropDownStyle = ComboBoxStyle.DropDownList
                For Each row As DataRow In gdtbTenpo.Rows
                    cbo.Items.Add(row("CD").ToString & " " & row("NM").ToString)
                Next
            Next
            AddHandler cbo店舗From.SelectedIndexChanged, Sub() If cbo店舗From.SelectedIndex >= 0 Then txt店舗From.Text = gdtbTenpo.Rows(cbo店舗From.SelectedIndex)("CD").ToString
            AddHandler cbo店舗To.SelectedIndexChanged, Sub() If cbo店舗To.SelectedIndex >= 0 Then txt店舗To.Text = gdtbTenpo.Rows(cbo店舗To.SelectedIndex)("CD").ToString
            AddHandler txt店舗From.TextChanged, Sub() sub店舗_Select(txt店舗From, cbo店舗From)
            AddHandler txt店舗To.TextChanged, Sub()
                                                 sub店舗_Select(txt店舗To, cbo店舗To)
                                                 lbl店舗NmTo.Text = fnc店舗名(txt店舗To.Text)
                                             End Sub
        End Sub

        ''' <summary>Selects the box's store in its list, or nothing when the code is not a store.</summary>
        Private Sub sub店舗_Select(txt As TextBox, cbo As ComboBox)
            Dim row As DataRow = gdtbTenpo.Rows.Find(CInt(Val(txt.Text)))
            Dim intIdx As Integer = If(row Is Nothing, -1, gdtbTenpo.Rows.IndexOf(row))
            If cbo.SelectedIndex <> intIdx Then cbo.SelectedIndex = intIdx
        End Sub

        Private Function fnc店舗名(strCd As String) As String
            Dim row As DataRow = gdtbTenpo.Rows.Find(CInt(Val(strCd)))
            Return If(row Is Nothing, "", row("NM").ToString)
        End Function

        ''' <summary>The initial text of item intI's From or To box: yyyy/MM month, the 1st to today, else the defined value.</summary>
        Private Function fnc初期値(intI As Integer, blnTo As Boolean) As String
            Dim strToday As String = gobjCommDB.mintSYSDATE.ToString
            Select Case intI
                Case C_年月
                    Return Format(CInt(Strings.Left(strToday, 6)), "0000/00")
                Case C_日付
                    Return Format(CInt(If(blnTo, strToday, Strings.Left(strToday, 6) & "01")), "0000/00/00")
            End Select
            Return CStr(If(blnTo, gudt項目Data(intI).mlngInitTo, gudt項目Data(intI).mlngInitFrom))
        End Function

        Private Sub sub項目_Layout(intI As Integer)
            With gudt項目Data(intI)
                Dim lbl As Label = Nothing
                If Not mlbl項目.TryGetValue(intI, lbl) Then lbl = New Label
                lbl.Text = .mstrName
                lbl.SetBounds(.mintPosX - 150, .mintPosY + 3, 145, 20)
                lbl.TextAlign = ContentAlignment.MiddleRight
                Controls.Add(lbl)
                Dim intWidth As Integer = .mintNnsMaxByte * 10 + 16
                Dim intX As Integer = .mintPosX
                sub箱_Layout(intI, 2 * intI - 1, False, intX, intWidth)
                intX += intWidth + 4
                If intI = C_店舗 Then
                    cbo店舗From.SetBounds(intX, .mintPosY, 150, 24) : Controls.Add(cbo店舗From)
                    cbo店舗From.TabIndex = .mintIndex * 10 + 1
                    intX += 154
                ElseIf intI = C_日付 Then
                    cbo日付From.SetBounds(intX, .mintPosY, 22, 24) : Controls.Add(cbo日付From)
                    cbo日付From.TabIndex = .mintIndex * 10 + 1
                    AddHandler cbo日付From.ValueChanged, Sub() txt日付From.Text = cbo日付From.Value.ToString("yyyy/MM/dd")
                    intX += 26
                End If
                If .mintToTxtFlag = 1 Then
                    Dim lblKara As Label = If(intI = C_店舗, lbl店舗から, New Label)
                    lblKara.Text = "～"
                    lblKara.SetBounds(intX, .mintPosY + 3, 24, 20) : Controls.Add(lblKara)
                    intX += 28
                    sub箱_Layout(intI, 2 * intI, True, intX, intWidth)
                    intX += intWidth + 4
                    If intI = C_店舗 Then
                        cbo店舗To.SetBounds(intX, .mintPosY, 150, 24) : Controls.Add(cbo店舗To)
                        cbo店舗To.TabIndex = .mintIndex * 10 + 6
                        lbl店舗NmTo.SetBounds(intX + 154, .mintPosY + 3, 120, 20) : Controls.Add(lbl店舗NmTo)
                    End If
                ElseIf .mintNoteFlag = 1 Then
                    Dim lblNote As New Label
                    lblNote.Text = .mstrNoteContents
                    lblNote.SetBounds(intX, .mintPosY + 3, 300, 20)
                    Controls.Add(lblNote)
                End If
            End With
        End Sub

        ''' <summary>Places one box, fills its first value and joins its events with control number intNo.</summary>
        Private Sub sub箱_Layout(intI As Integer, intNo As Integer, blnTo As Boolean, intX As Integer, intWidth As Integer)
            Dim dic = If(blnTo, mtxtTo, mtxtFrom)
            Dim txt As TextBox = Nothing
            If Not dic.TryGetValue(intI, txt) Then txt = New TextBox : dic(intI) = txt
            txt.SetBounds(intX, gudt項目Data(intI).mintPosY, intWidth, 24)
            txt.MaxLength = gudt項目Data(intI).mintNnsMaxByte
            txt.TabIndex = gudt項目Data(intI).mintIndex * 10 + If(blnTo, 5, 0)
            txt.TabStop = gudt項目Data(intI).mintTabStop = 1
            mstrInit(txt) = fnc初期値(intI, blnTo)
            Dim strCommand As String = ""
            If Not blnTo AndAlso gudtCommandData IsNot Nothing AndAlso intI <= UBound(gudtCommandData) Then
                strCommand = Trim(gudtCommandData(intI).mstrConnand)
            End If
            txt.Text = If(strCommand = "", mstrInit(txt), fnc書式(intI, strCommand))
            Controls.Add(txt)
            AddHandler txt.Enter, Sub() RaiseEvent Frmプリント範囲_TxtIn(intNo)
            AddHandler txt.TextChanged, Sub() RaiseEvent Frmプリント範囲_Txtchg(intNo)
            AddHandler txt.Leave, Sub()
                                      If txt.Text = "" Then txt.Text = mstrInit(txt)
                                      RaiseEvent Frmプリント範囲_Lost(intNo)
                                  End Sub
        End Sub

        ''' <summary>A command-line month or date given as digits, in the box's yyyy/MM or yyyy/MM/dd form.</summary>
        Private Shared Function fnc書式(intI As Integer, strValue As String) As String
            If intI = C_年月 AndAlso strValue Like "######" Then Return Format(CInt(strValue), "0000/00")
            If intI = C_日付 AndAlso strValue Like "########" Then Return Format(CInt(strValue), "0000/00/00")
            Return strValue
        End Function

        ''' <summary>Builds check or radio group intG from its definition: options 1-6 show when flagged.</summary>
        Private Sub sub群_Layout(udtData() As チェックボックス項目, intG As Integer, ctls() As ButtonBase, gbx As GroupBox)
            If udtData Is Nothing OrElse intG > UBound(udtData) OrElse udtData(intG).mintFlag <> 1 Then Return
            With udtData(intG)
                gbx.Text = Trim(.mstrGbxNm)
                gbx.SetBounds(.mintLocationX, .mintLocationY, .mintSizeWidth, .mintSizeHeight)
                Dim blnFlag() As Boolean = {.mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag, .mblnchkNm5Flag, .mblnchkNm6Flag}
                Dim intX() As Integer = {.mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X, .mintchkNm5_X, .mintchkNm6_X}
                Dim intY() As Integer = {.mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y, .mintchkNm5_Y, .mintchkNm6_Y}
                Dim strNm() As String = {.mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4, .mstrchkNm5, .mstrchkNm6}
                Dim blnChk() As Boolean = {.mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk}
                For intN As Integer = 0 To 5
                    If Not blnFlag(intN) Then Continue For
                    Dim ctl As ButtonBase = ctls(intN)
                    Dim intNo As Integer = intN + 1
                    ctl.Text = Trim(strNm(intN))
                    ctl.SetBounds(intX(intN) - If(intX(intN) > 100, 130, 20), intY(intN) - 4, 180, 24)
                    gbx.Controls.Add(ctl)
                    If TypeOf ctl Is CheckBox Then
                        DirectCast(ctl, CheckBox).Checked = blnChk(intN)
                        AddHandler DirectCast(ctl, CheckBox).CheckedChanged, Sub() subGroupChg(udtData, intG, intNo)
                    Else
                        DirectCast(ctl, RadioButton).Checked = blnChk(intN)
                        AddHandler DirectCast(ctl, RadioButton).CheckedChanged,
                            Sub() If DirectCast(ctl, RadioButton).Checked Then subGroupChg(udtData, intG, intNo)
                    End If
                Next
            End With
            Controls.Add(gbx)
        End Sub

        Private Sub subGroupChg(udtData() As チェックボックス項目, intG As Integer, intNo As Integer)
            If udtData Is gudtチェックボックス項目Data Then
                If intG = 1 Then RaiseEvent Frmプリント範囲_Chk1Chg(intNo) Else RaiseEvent Frmプリント範囲_Chk2chg(intNo)
            Else
                Select Case intG
                    Case 1 : RaiseEvent Frmプリント範囲_Rbn1Chg(intNo)
                    Case 2 : RaiseEvent Frmプリント範囲_Rbn2Chg(intNo)
                    Case 3 : RaiseEvent Frmプリント範囲_Rbn3Chg(intNo)
                End Select
            End If
        End Sub

        ''' <summary>Enables the panel's buttons as Fkey says.</summary>
        Public Sub subFkey_Function()
            CntFP.subEnable()
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            Dim keyCode As Keys = keyData And Keys.KeyCode
            If keyCode >= Keys.F1 AndAlso keyCode <= Keys.F12 AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
                subKey(keyCode - Keys.F1 + 1 + If((keyData And Keys.Shift) = Keys.Shift, 12, 0))
                Return True
            End If
            mblnChk_Cancel = (keyData = (Keys.Tab Or Keys.Shift))
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        ''' <summary>Key intKey (1-24) pressed or clicked: key 13 changes the operator, the others raise Out.</summary>
        Private Sub subKey(intKey As Integer)
            If Not Fkey(intKey) Then Return
            If intKey = 13 Then
                Dim lng担当者 As Long
                If fnc担当者入力(lng担当者) Then
                    glngIni担当者 = lng担当者
                    CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                    CntHP.mcntHP_Disp()
                End If
                Return
            End If
            RaiseEvent Frmプリント範囲_Out(intKey)
        End Sub

        ''' <summary>Asks for an operator code; False when cancelled or not a number.</summary>
        Private Function fnc担当者入力(ByRef lng担当者 As Long) As Boolean
            Using frm As New Form, txt As New TextBox, btn As New Button
                frm.Text = "担当者変更"
                frm.ClientSize = New Size(260, 70)
                frm.StartPosition = FormStartPosition.CenterParent
                frm.Controls.Add(New Label With {.Text = "担当者コード:", .Bounds = New Rectangle(8, 12, 100, 20)})
                txt.SetBounds(110, 8, 80, 24) : txt.MaxLength = 5
                btn.Text = "OK" : btn.DialogResult = DialogResult.OK : btn.SetBounds(196, 8, 56, 26)
                frm.Controls.AddRange({txt, btn})
                frm.AcceptButton = btn
                Dim ctlActive As Control = ActiveControl
                Dim res As DialogResult = frm.ShowDialog(Me)
                If ctlActive IsNot Nothing Then ctlActive.Focus()
                If res <> DialogResult.OK OrElse Not IsNumeric(txt.Text) Then Return False
                lng担当者 = CLng(txt.Text)
                Return True
            End Using
        End Function

        ''' <summary>The supplier's name (SIIRE.NM) while the supplier item is in use; "" otherwise.</summary>
        Public Function fncSiire_Nm_Get(intCd As Integer) As String
            If gudt項目Data(7).mintFlag <> 1 Then Return ""
            Dim dtb As DataTable = mcnnMate.Table("SELECT NM FROM SIIRE WHERE KAISYA = @p0 AND CD = @p1",
                                                  CInt(Val(gobjCommDB.Xml初期設定.Xml会社)), intCd)
            Return If(dtb.Rows.Count = 0, "", dtb.Rows(0)(0).ToString)
        End Function
    End Class

    ''' <summary>Header panel: title, program id, version, store, terminal, operator, printer (items 0-11).</summary>
    Public Class CntHeader
        Inherits Panel
        Public mcntHP_NAME(11) As String
        Private ReadOnly mlbl(11) As Label
        Private Shared ReadOnly mintX() As Integer = {8, 260, 360, 470, 550, 610, 690, 750, 810, 870, 0, 880}

        Public Sub New()
            Height = 40
            BackColor = Color.FromArgb(0, 64, 128)
            For intI As Integer = 0 To 11
                mlbl(intI) = New Label With {.ForeColor = Color.White, .AutoSize = True, .Top = 12, .Left = mintX(intI)}
                If intI = 0 Then mlbl(intI).Font = New Font("IPAGothic", 16.0!, FontStyle.Bold, GraphicsUnit.Pixel) : mlbl(intI).Top = 8
                If intI <> 10 Then Controls.Add(mlbl(intI))
            Next
            mlbl(11).Left = 880 : mlbl(11).Top = 22
        End Sub

        Public Sub mcntHP_Init()
            For intI As Integer = 0 To 11
                mcntHP_NAME(intI) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 11
                mlbl(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub
    End Class

    ''' <summary>Function panel: buttons for keys 1-24, a message line and a progress bar.</summary>
    Public Class CntFunction
        Inherits Panel
        Public Event FunctionClick(intKey As Integer)
        Public mcntFPintF_FUNC(24) As Boolean
        ''' <summary>Enabled state of keys 1-24.</summary>
        Public Fkey(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ''' <summary>(0) the progress maximum, (1) its value.</summary>
        Public mcntFPintPbar(1) As Integer
        Private ReadOnly mbtn(24) As Button
        Private ReadOnly mlblMsg As New Label
        Private ReadOnly mpbr As New ProgressBar

        Public Sub New()
            Height = 112
            BackColor = Color.FromArgb(64, 64, 64)
            mlblMsg.SetBounds(8, 6, 700, 22)
            mlblMsg.ForeColor = Color.Yellow
            mpbr.SetBounds(720, 6, 290, 20)
            Controls.AddRange({mlblMsg, mpbr})
            For intI As Integer = 1 To 24
                Dim intKey As Integer = intI
                mbtn(intI) = New Button With {.Visible = False, .Enabled = False}
                mbtn(intI).SetBounds(6 + ((intI - 1) Mod 12) * 84, 32 + ((intI - 1) \ 12) * 40, 80, 36)
                AddHandler mbtn(intI).Click, Sub() RaiseEvent FunctionClick(intKey)
                Controls.Add(mbtn(intI))
            Next
        End Sub

        Public Sub mcntFP_Init()
            For intI As Integer = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = Color.LightGray
                mcntFPcolFColor(intI) = Color.Black
            Next
        End Sub

        ''' <summary>Shows the keys (1), the message line (5) or the progress bar (6).</summary>
        Public Sub cntsubFP_Disp(intMode As Integer)
            Select Case intMode
                Case 1
                    For intI As Integer = 1 To 24
                        mbtn(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                        mbtn(intI).BackColor = mcntFPcolBColor(intI)
                        mbtn(intI).ForeColor = mcntFPcolFColor(intI)
                        mbtn(intI).Visible = mcntFPstrL_NAME(intI) <> ""
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpbr.Maximum = Math.Max(mcntFPintPbar(0), 1)
                    mpbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbr.Maximum)
            End Select
        End Sub

        Friend Sub subEnable()
            For intI As Integer = 1 To 24
                mbtn(intI).Enabled = Fkey(intI)
            Next
        End Sub
    End Class

End Namespace
