''' <summary>
''' 帳票のプリンター設定 (Shift+F5)。OK で gstrPrinterNm と画面定義の Xmlプリンター を変え、画面定義ファイルに
''' 書き戻してヘッダーの 11 番に出す。空白はいつものプリンター。キャンセルは何も変えない。
''' </summary>
Public Class FrmH0806MTAA_設定
    Inherits System.Windows.Forms.Form

    Private lstPrinter As New ListBox
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button

    Public Sub New()
        MyBase.New()
        Me.Text = "プリンター設定"
        Me.Font = New Font("IPAGothic", 12.0!, FontStyle.Regular, GraphicsUnit.Pixel)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(420, 300)
        lstPrinter.SetBounds(12, 12, 396, 236)
        btnOK.SetBounds(216, 258, 90, 32) : btnOK.Text = "OK"
        btnCancel.SetBounds(318, 258, 90, 32) : btnCancel.Text = "キャンセル"
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange({lstPrinter, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel

        ' The blank first entry stands for the default printer; choosing it stores an empty name.
        lstPrinter.Items.Add("")
        For Each strPrinter As String In Printing.PrinterSettings.InstalledPrinters
            lstPrinter.Items.Add(strPrinter)
        Next
        ' IndexOf gives -1 when the saved name is not installed, and Math.Max then falls back to
        ' index 0, the blank entry.
        lstPrinter.SelectedIndex = Math.Max(lstPrinter.Items.IndexOf(Trim(gstrPrinterNm)), 0)
    End Sub

    ''' <summary>閉じたら破棄する。</summary>
    Public Shadows Function ShowDialog() As DialogResult
        ' The form is disposed as soon as the modal loop ends, so an instance can be shown only
        ' once.
        Dim res As DialogResult = MyBase.ShowDialog()
        Me.Dispose()
        Return res
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim frmMain As mFrmH0806MTA = Nothing

        gstrPrinterNm = lstPrinter.SelectedItem.ToString
        ' If several main forms are open the last one found wins; with none, only the global and
        ' the header change.
        For Each frm As Form In Application.OpenForms
            If TypeOf frm Is mFrmH0806MTA Then frmMain = DirectCast(frm, mFrmH0806MTA)
        Next
        If frmMain IsNot Nothing Then
            frmMain.mXml画面定義.Xmlプリンター = gstrPrinterNm
            ' Overwrites the whole definition file (append False) in Shift_JIS with every field of
            ' XmlData, not just the printer.
            Using objStreamWriter As New IO.StreamWriter(frmMain.mstrXml画面定義_File, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
                Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmH0806MTA.XmlData))
                serializer.Serialize(objStreamWriter, frmMain.mXml画面定義)
            End Using
        End If
        With gFrmプリント範囲.CntHP
            .mcntHP_NAME(11) = gstrPrinterNm
            .mcntHP_Disp()
        End With
        ' Setting DialogResult closes the modal form and makes ShowDialog return OK.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
