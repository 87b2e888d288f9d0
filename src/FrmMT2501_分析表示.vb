''' <summary>
''' Displays the product count of each of 16 rank zones and lets the user toggle zones on and off,
''' then show, print, save as PDF or write to CSV the rows of the shared table gdtbMain whose ZONE
''' is selected, or print an image of the screen. Load binds the zone buttons and labels into
''' 1-based arrays. Shown fills the header, function panel and rank fields, then resets every zone
''' to unselected. The panel raises cntFkey_Down for key presses and clicks. Each output first
''' requires at least one selected zone and re-sorts gdtbMain, replacing the global table, then
''' hands off to mFrmRptPrint via gintPrintType or writes CSV through gobjCommDB.
''' </summary>
Public Class FrmMT2501_分析表示

    Public strPrinter As String = ""
    ''' <summary>
    ''' Enable flags for function keys 1 to 24, with index 0 unused. Shown copies them from the
    ''' function panel and writes them back.
    ''' </summary>
    Private Fkey(24) As Boolean
    ''' <summary>
    ''' Index 0 of both arrays stays empty, so a zone number 1 to 16 indexes BtnZone, lblZone,
    ''' gintZone_Count and gblnZone_Flag alike.
    ''' </summary>
    Private BtnZone(16) As Button
    Private lblZone(16) As Label


#Region "フォームロード"

    ''' <summary>
    ''' Maps the 16 designer buttons and labels to their zone numbers. This must run before Shown
    ''' and the click handlers, which reach the controls only through these arrays.
    ''' </summary>
    Private Sub FrmMT2501_分析表示_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.BtnZone(1) = Me.btn01
        Me.BtnZone(2) = Me.btn02
        Me.BtnZone(3) = Me.btn03
        Me.BtnZone(4) = Me.btn04
        Me.BtnZone(5) = Me.btn05
        Me.BtnZone(6) = Me.btn06
        Me.BtnZone(7) = Me.btn07
        Me.BtnZone(8) = Me.btn08
        Me.BtnZone(9) = Me.btn09
        Me.BtnZone(10) = Me.btn10
        Me.BtnZone(11) = Me.btn11
        Me.BtnZone(12) = Me.btn12
        Me.BtnZone(13) = Me.btn13
        Me.BtnZone(14) = Me.btn14
        Me.BtnZone(15) = Me.btn15
        Me.BtnZone(16) = Me.btn16

        Me.lblZone(1) = Me.lbl01
        Me.lblZone(2) = Me.lbl02
        Me.lblZone(3) = Me.lbl03
        Me.lblZone(4) = Me.lbl04
        Me.lblZone(5) = Me.lbl05
        Me.lblZone(6) = Me.lbl06
        Me.lblZone(7) = Me.lbl07
        Me.lblZone(8) = Me.lbl08
        Me.lblZone(9) = Me.lbl09
        Me.lblZone(10) = Me.lbl10
        Me.lblZone(11) = Me.lbl11
        Me.lblZone(12) = Me.lbl12
        Me.lblZone(13) = Me.lbl13
        Me.lblZone(14) = Me.lbl14
        Me.lblZone(15) = Me.lbl15
        Me.lblZone(16) = Me.lbl16

    End Sub

#End Region

#Region "フォーム　Ｓｈｏｗｎイベント"
    '/**********************************************************************************************************/
    Private Sub FrmMT2501_分析表示_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        '/**********************************************************************************************************/
        Dim i As Integer   ' Loopカウンタ

        ' gHeaderTitle is shared. The CSV and PDF code strips its half-width and full-width spaces
        ' and uses the result for dialog titles and file names.
        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()    ' 「品種ランク分析」

        ' ヘッダーの設定
        With CntHP1
            ' The header is reset with Init, given its title and then drawn with Disp.
            .mcntHP_Init()
            .mcntHP_NAME(0) = gHeaderTitle
            .mcntHP_Disp()
        End With

        ' ファンクションパネルの設定
        With CntFP1
            ' Init resets the panel before the entries below are set. Entries flagged False keep
            ' their label and colours but are not enabled.
            .mcntFP_Init()

            .mcntFPintF_FUNC(0) = True

            .mcntFPintF_FUNC(1) = True
            .mcntFPstrL_NAME(1) = "F1"
            .mcntFPstrB_NAME(1) = "戻る"
            .mcntFPcolBColor(1) = Color.LightCoral
            .mcntFPcolFColor(1) = Color.Black

            ' F3 here, and F9, F13 and F17 below, are defined but start disabled.
            .mcntFPintF_FUNC(3) = False
            .mcntFPstrL_NAME(3) = "F3"
            .mcntFPstrB_NAME(3) = "中止"
            .mcntFPcolBColor(3) = Color.LightPink
            .mcntFPcolFColor(3) = Color.Red

            .mcntFPintF_FUNC(5) = True
            .mcntFPstrL_NAME(5) = "F5"
            .mcntFPstrB_NAME(5) = "表示"
            .mcntFPcolBColor(5) = gcolB表示
            .mcntFPcolFColor(5) = gcolF表示

            .mcntFPintF_FUNC(6) = True
            .mcntFPstrL_NAME(6) = "F6"
            .mcntFPstrB_NAME(6) = "即印字"
            .mcntFPcolBColor(6) = gcolB即印字
            .mcntFPcolFColor(6) = gcolF即印字

            .mcntFPintF_FUNC(7) = True
            .mcntFPstrL_NAME(7) = "F7"
            .mcntFPstrB_NAME(7) = "ＰＤＦ"
            .mcntFPcolBColor(7) = gcolBＰＤＦ
            .mcntFPcolFColor(7) = gcolFＰＤＦ

            .mcntFPintF_FUNC(8) = True
            .mcntFPstrL_NAME(8) = "F8"
            .mcntFPstrB_NAME(8) = "ＣＳＶ"
            .mcntFPcolBColor(8) = gcolBＣＳＶ
            .mcntFPcolFColor(8) = gcolFＣＳＶ

            .mcntFPintF_FUNC(9) = False
            .mcntFPstrL_NAME(9) = "F9"
            .mcntFPstrB_NAME(9) = "再分析"
            .mcntFPcolBColor(9) = gcolBＣＳＶ
            .mcntFPcolFColor(9) = gcolFＣＳＶ

            .mcntFPintF_FUNC(12) = True
            .mcntFPstrL_NAME(12) = "F12"
            .mcntFPstrB_NAME(12) = "プリント"
            .mcntFPcolBColor(12) = Color.White
            .mcntFPcolFColor(12) = Color.Black

            ' F4 is set up only when gint画像作成 is 1. Otherwise it keeps whatever Init left.
            If gint画像作成 = 1 Then
                .mcntFPintF_FUNC(4) = True
                .mcntFPstrL_NAME(4) = "F4"
                .mcntFPstrB_NAME(4) = "画像作成"
                .mcntFPcolBColor(4) = Color.White
                .mcntFPcolFColor(4) = Color.Black

            End If

            .mcntFPintF_FUNC(13) = False  ' F13
            .mcntFPstrL_NAME(13) = "F1 "
            .mcntFPstrB_NAME(13) = "担当者"
            .mcntFPcolBColor(13) = Color.LightGray
            .mcntFPcolFColor(13) = Color.Black

            .mcntFPintF_FUNC(17) = False  ' F17
            .mcntFPstrL_NAME(17) = "F5 "
            .mcntFPstrB_NAME(17) = "設定"
            .mcntFPcolBColor(17) = Color.LightGray
            .mcntFPcolFColor(17) = Color.Black

            ' Fkey mirrors the panel's flags so both stay in step before the panel is drawn.
            For i = 1 To 24
                Fkey(i) = .mcntFPintF_FUNC(i)
            Next i
            .cntsubFP_Disp(1)
        End With

        CntHP1.mcntHP_Disp()

        ' This clears the "選択" marks. The matching Tag and gblnZone_Flag reset happens in
        ' subZone_Count_Disp.
        For i = 1 To 16
            lblZone(i).Text = ""
        Next

        ' These reassign the same enable states set on the panel above. The full array is then
        ' copied back to the panel and redrawn.
        Fkey(1) = True
        Fkey(3) = False
        Fkey(5) = True
        Fkey(6) = True
        Fkey(7) = True
        Fkey(8) = True
        Fkey(9) = False
        Fkey(12) = True
        If gint画像作成 = 1 Then
            Fkey(4) = True
        End If
        Fkey(13) = False
        Fkey(17) = False


        For i = 1 To 24
            CntFP1.mcntFPintF_FUNC(i) = Fkey(i)
        Next i
        CntFP1.cntsubFP_Disp(1)

        txtTate.Text = gstrNameT
        txtYoko.Text = gstrNameY
        ' The same A and B thresholds are shown for the vertical and horizontal axes.
        txtTA.Text = Format(gintRank_A, "#0")
        txtYA.Text = Format(gintRank_A, "#0")
        txtTB.Text = Format(gintRank_B, "#0")
        txtYB.Text = Format(gintRank_B, "#0")

        ' 各ブロック区分に該当する件数
        Call subZone_Count_Disp()

        Me.Refresh()
    End Sub
#End Region

#Region "ファンクションキーの入力処理（Key_Downイベント）"
    ''' <summary>
    ''' Converts a function key to its panel number by offset from F1. F1 gives 1, F5 gives 5 and
    ''' F24 gives 24. The panel then raises cntFkey_Down if that key is enabled.
    ''' </summary>
    Private Sub Frm分析表示_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' ファンクションキー入力処理      
        If (e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24) Then
            ' ファンクションキー番号を渡す
            Me.CntFP1.cntFkey_Down_Chk(e.KeyCode - (Keys.F1 - 1))
        End If
        ' Every key, function key or not, is marked handled here.
        e.Handled = True
    End Sub
#End Region

#Region "ファンクションクリック処理"
    '/**********************************************************************************************************/
    Private Sub CntFP1_cntFkey_Down(ByVal e As Integer) Handles CntFP1.cntFkey_Down
        '/**********************************************************************************************************/
        Dim FrmRptPrint As mFrmRptPrint = New mFrmRptPrint

        ' Each output sets gintPrintType just before opening the report form. F5 uses 1, F6 uses
        ' 2, F7 uses 3 and F12 uses 4.
        Select Case e
            'Ｆ１（終了・戻る）
            Case 1  '終了
                Me.Close()

            Case 5    '表示
                ' The check also re-sorts gdtbMain when it passes, so the report reads the table
                ' in sorted row order.
                If fnc実行条件チェック() Then
                    gintPrintType = 1
                    FrmRptPrint.ShowDialog()
                    FrmRptPrint.Dispose()
                    FrmRptPrint = Nothing
                End If

            Case 6    '即印字
                If fnc実行条件チェック() Then
                    With gobjCommDB
                        If .FncGET_MSG(24, 24) Then
                            CntFP1.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    ' メッセージの表示
                    CntFP1.cntsubFP_Disp(5)
                    ' Refresh paints the message before the modal report form blocks this form.
                    CntFP1.Refresh()

                    gintPrintType = 2
                    FrmRptPrint.ShowDialog()
                    FrmRptPrint.Dispose()
                    FrmRptPrint = Nothing
                    With gobjCommDB
                        If .FncGET_MSG(25, 25) Then
                            CntFP1.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    ' メッセージの表示
                    CntFP1.cntsubFP_Disp(5)
                    CntFP1.Refresh()
                End If

            ' PDF output asks for a file through subPDFFile_Out first. A failed selection check
            ' clears the message line.
            Case 7
                If fnc実行条件チェック() Then
                    ' メッセージを出力する
                    With gobjCommDB
                        If .FncGET_MSG(28, 28) Then
                            CntFP1.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    ' メッセージの表示
                    CntFP1.cntsubFP_Disp(5)

                    Dim intStatus As Integer
                    intStatus = subPDFFile_Out()
                    ' The report opens only on status 0; cancel, a missing file and other errors
                    ' have already shown their message.
                    If intStatus = 0 Then
                        gintPrintType = 3
                        FrmRptPrint.ShowDialog()
                        FrmRptPrint.Dispose()
                        FrmRptPrint = Nothing
                    End If
                Else
                    ' メッセージを出力する
                    CntFP1.mcntFPstrMsg = ""
                    ' メッセージの表示
                    CntFP1.cntsubFP_Disp(5)
                End If

            Case 8    'ＣＳＶ出力
                If fnc実行条件チェック() Then
                    ' ＣＳＶ書き出し関数
                    Call subＣＳＶ書出処理()
                Else
                    ' メッセージを出力する
                    CntFP1.mcntFPstrMsg = ""
                    ' メッセージの表示
                    CntFP1.cntsubFP_Disp(5)
                End If

            ' The screen is captured before the report form opens, so the image shows this form
            ' and not the report.
            Case 12  '印刷
                CntFP1.mcntFPstrMsg = "画面プリント実行中です。"
                CntFP1.cntsubFP_Disp(5)
                CntFP1.Refresh()

                ' ａｃｔｉｖｅｒｅｐｏｒｔｓの表示をおこなうと印刷補助ツールを起動させる
                Call subScreenImage_Get()

                gintPrintType = 4
                FrmRptPrint.ShowDialog()
                FrmRptPrint.Dispose()
                FrmRptPrint = Nothing

                CntFP1.mcntFPstrMsg = "画面プリント終了しました。"
                CntFP1.cntsubFP_Disp(5)
                CntFP1.Refresh()

            Case 4  ' 画像作成
                ' Sorting by rank descending puts rows whose ranks are both 0 last, so the first N
                ' rows counted by Sub画像作成 are exactly the ones with a nonzero rank. Zone selection
                ' plays no part here.
                Call subdtbMain_Sort()
                Call Sub画像作成()

        End Select
        ' キーコードのクリア
        e = 0
    End Sub
#End Region

#Region "ｆｎｃ実行条件チェック"
    ''' <summary>
    ''' Returns False with a message box when no zone is selected. Otherwise it sorts gdtbMain and
    ''' returns True, so callers may rely on sorted row order after a True result.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        Dim ｂｏｏｌ As Boolean = True
        Dim intI As Integer
        Dim intZone As Integer = 0

        For intI = 1 To 16
            ' Each label Tag holds 0 or 1 as set by subZone_Count_Disp and subZone_Click_Sub. The
            ' sum is the number of selected zones; with zones 3 and 7 selected it is 2.
            intZone = intZone + CInt(Me.lblZone(intI).Tag)
        Next

        If intZone = 0 Then
            MsgBox("対象が選択されていません。")
            ｂｏｏｌ = False
        Else
            ' ソート
            Call subdtbMain_Sort()
        End If

        Return ｂｏｏｌ
    End Function
#End Region

#Region "subメインーソート"
    ''' <summary>
    ''' Rebuilds gdtbMain with its rows physically in sort order, so code that walks Rows by index
    ''' sees the sorted order. The sort is T_RANKU then Y_RANKU descending, then two keys picked by
    ''' gintRbn1_Type and two by gintRbn3_Type.
    ''' </summary>
    Private Sub subdtbMain_Sort()
        Dim dtbTemp As DataTable

        Dim strTmp1 As String
        Dim strTmp2 As String
        Dim strTmp3 As String

        strTmp1 = " T_RANKU DESC , Y_RANKU DESC "
        strTmp2 = ""
        strTmp3 = ""

        ' A type outside 1 to 8 leaves its key pair empty, and the sort falls back to the
        ' remaining keys.
        Select Case gintRbn1_Type
            Case 1
                strTmp2 = " , U_KOSU DESC , U_URKEI DESC　"
            Case 2
                strTmp2 = " , U_URKEI DESC , U_KOSU DESC "
            Case 3
                strTmp2 = " , S_KOSU DESC , S_UKEI DESC "
            Case 4
                strTmp2 = " , S_UKEI DESC , S_KOSU DESC "
            Case 5
                strTmp2 = " , Z_KOSU DESC , Z_UKEI DESC "
            Case 6
                strTmp2 = " , Z_UKEI DESC , Z_KOSU DESC "
            Case 7
                strTmp2 = " , A_RITU DESC , A_KIN  DESC "
            Case 8
                strTmp2 = "  , A_KIN  DESC　, A_RITU DESC "
        End Select


        Select Case gintRbn3_Type

            Case 1
                strTmp3 = " , U_KOSU DESC , U_URKEI DESC　"
            Case 2
                strTmp3 = " , U_URKEI DESC , U_KOSU DESC "

            Case 3
                strTmp3 = " , S_KOSU DESC , S_UKEI DESC "

            Case 4
                strTmp3 = " , S_UKEI DESC , S_KOSU DESC "

            Case 5
                strTmp3 = " , Z_KOSU DESC , Z_UKEI DESC "

            Case 6
                strTmp3 = " , Z_UKEI DESC , Z_KOSU DESC "

            Case 7
                strTmp3 = " , A_RITU DESC , A_KIN  DESC "

            Case 8
                strTmp3 = " , A_KIN  DESC , A_RITU DESC "

        End Select

        With gdtbMain.DefaultView

            ' Clone copies only the columns, so the new table starts empty with the same schema.
            dtbTemp = gdtbMain.Clone

            ' With gintRbn1_Type 2 and gintRbn3_Type 1 the sort is by T_RANKU, Y_RANKU, U_URKEI,
            ' U_KOSU, U_KOSU and U_URKEI, all descending.
            .Sort = strTmp1 & strTmp2 & strTmp3

            ' ImportRow copies each row in the view's sorted order into the new table.
            For Each rv As DataRowView In gdtbMain.DefaultView
                dtbTemp.ImportRow(rv.Row)
            Next
        End With
        ' The old table is emptied, and the global then refers to the new, sorted table.
        gdtbMain.Clear()
        gdtbMain = dtbTemp
    End Sub
#End Region

#Region "subｚｏｎｅ_Count_Disp各ブロック区分に該当する件数を表示する。"

    ''' <summary>
    ''' Shows each zone's count on its button and marks every zone unselected in both the label Tag
    ''' and gblnZone_Flag.
    ''' </summary>
    Private Sub subZone_Count_Disp()
        ' 各ブロック区分に該当する件数
        For i = 1 To 16
            ' The format always shows at least one digit, so a zone with no rows shows "0".
            BtnZone(i).Text = Format(gintZone_Count(i), "#####0")
            lblZone(i).Tag = 0
            gblnZone_Flag(i) = False
        Next
    End Sub
#End Region

#Region "subｚｏｎｅ_Click選択・未選択書き換え"
    ''' <summary>
    ''' Same toggle as subZone_Click_Sub, but the zone number comes from the clicked button's Tag,
    ''' which must hold 1 to 16.
    ''' </summary>
    Private Sub subZone_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intI As Integer
        intI = CType(sender, Button).Tag

        If Me.lblZone(intI).Tag = 1 Then
            Me.lblZone(intI).Text = ""
            Me.lblZone(intI).Tag = 0
            gblnZone_Flag(intI) = False
            Me.lblZone(intI).Refresh()
        Else
            Me.lblZone(intI).Text = "選択"
            Me.lblZone(intI).Tag = 1
            gblnZone_Flag(intI) = True
            Me.lblZone(intI).Refresh()
        End If
    End Sub
#End Region

#Region "Click"
    Private Sub btn01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn01.Click
        subZone_Click_Sub(1)
    End Sub

    Private Sub btn02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn02.Click
        subZone_Click_Sub(2)
    End Sub

    Private Sub btn03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn03.Click
        subZone_Click_Sub(3)
    End Sub

    Private Sub btn04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn04.Click
        subZone_Click_Sub(4)
    End Sub

    Private Sub btn05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn05.Click
        subZone_Click_Sub(5)
    End Sub

    Private Sub btn06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn06.Click
        subZone_Click_Sub(6)

    End Sub

    Private Sub btn07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn07.Click
        subZone_Click_Sub(7)

    End Sub

    Private Sub btn08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn08.Click
        subZone_Click_Sub(8)

    End Sub

    Private Sub btn09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn09.Click
        subZone_Click_Sub(9)

    End Sub

    Private Sub btn10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn10.Click
        subZone_Click_Sub(10)

    End Sub

    Private Sub btn11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn11.Click
        subZone_Click_Sub(11)

    End Sub

    Private Sub btn12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn12.Click
        subZone_Click_Sub(12)

    End Sub

    Private Sub btn13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn13.Click
        subZone_Click_Sub(13)

    End Sub

    Private Sub btn14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn14.Click
        subZone_Click_Sub(14)

    End Sub

    Private Sub btn15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn15.Click
        subZone_Click_Sub(15)

    End Sub

    Private Sub btn16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn16.Click
        subZone_Click_Sub(16)

    End Sub
#End Region

#Region "選択・未選択書き換え共通"
    ''' <summary>
    ''' Toggles one zone and keeps three records in step. The label text shows the state, the label
    ''' Tag feeds fnc実行条件チェック, and gblnZone_Flag filters rows in fncCSV_Write_Item. Refresh repaints
    ''' the label at once.
    ''' </summary>
    Private Sub subZone_Click_Sub(ByVal intI As Integer)
        If Me.lblZone(intI).Tag = 1 Then
            Me.lblZone(intI).Text = ""
            Me.lblZone(intI).Tag = 0
            gblnZone_Flag(intI) = False
            Me.lblZone(intI).Refresh()
        Else
            Me.lblZone(intI).Text = "選択"
            Me.lblZone(intI).Tag = 1
            gblnZone_Flag(intI) = True
            Me.lblZone(intI).Refresh()
        End If
    End Sub
#End Region

#Region "ファイルシェルプリント処理"

    ''' <summary>
    ''' Copies the active window to the clipboard and saves it as a bitmap for the F12 report.
    ''' </summary>
    Private Sub subScreenImage_Get()

        Dim hImage As IDataObject
        Dim bm As Bitmap

        ' "%{PRTSC}" sends Alt+Print Screen and waits for it to be processed, which on Windows
        ' puts an image of the active window on the clipboard.
        Call SendKeys.SendWait("%{PRTSC}")

        'クリップボードから画像を取得する
        hImage = Clipboard.GetDataObject()
        'データがビットマップ形式か調べる
        ' Mono gives no clipboard object when the clipboard is empty.
        If hImage IsNot Nothing AndAlso hImage.GetDataPresent(DataFormats.Bitmap) Then
            'ビットマップデータとして取得する
            bm = DirectCast(hImage.GetData(DataFormats.Bitmap), Bitmap)

            ' The bitmap is written in BMP format to the path returned by gfncScreenImage_File.
            bm.Save(gfncScreenImage_File(), System.Drawing.Imaging.ImageFormat.Bmp)

        Else
            ' With no bitmap on the clipboard, no file is written, but the caller still opens the
            ' report.
            Return
        End If
    End Sub
#End Region

#Region "Sub画像作成"
    ''' <summary>
    ''' Counts rows with a nonzero rank on either axis and opens the image form for that many
    ''' leading rows. It depends on the caller having sorted gdtbMain first.
    ''' </summary>
    Private Sub Sub画像作成()
        Dim intT_RANKU As Integer
        Dim intY_RANKU As Integer

        Dim intMax As Integer
        Dim intI As Integer
        Dim dr商品 As System.Data.DataRow

        For intI = 0 To gdtbMain.Rows.Count - 1
            dr商品 = gdtbMain.Rows(intI)
            intT_RANKU = CType(dr商品.Item("T_RANKU"), Integer)
            intY_RANKU = CType(dr商品.Item("Y_RANKU"), Integer)
            ' A row is skipped only when both ranks are 0. A row with T_RANKU 0 and Y_RANKU 2 is
            ' still counted.
            If intT_RANKU = 0 And intY_RANKU = 0 Then
                Continue For
            End If
            intMax = intMax + 1
        Next

        If intMax = 0 Then
            MsgBox("画像作成対象はありません。")
            Exit Sub
        End If

        Sub画像作成_Go(intMax)
    End Sub
#End Region

#Region "Sub画像作成_Go"
    ''' <summary>
    ''' Passes the JAN codes of the first intMax rows of gdtbMain to the image form and shows it
    ''' modally.
    ''' </summary>
    Private Sub Sub画像作成_Go(ByVal intMax As Integer)
        Dim objFrm画像Demo As Frm画像demo.mFrm画像Demo = New Frm画像demo.mFrm画像Demo
        Dim intI As Integer
        Dim dr商品 As System.Data.DataRow

        With objFrm画像Demo
            .CommDB = gobjCommDB
            .MODE = 0
            .intSYOHN_Max = intMax

            ' The arrays are used from index 1. With intMax 3 they get bounds 0 to 3, and rows 0
            ' to 2 fill slots 1 to 3.
            ReDim .intTENPO(intMax)
            ReDim .lngSYOHN(intMax)

            For intI = 0 To intMax - 1
                dr商品 = gdtbMain.Rows(intI)

                .intTENPO(intI + 1) = 0
                ' The JAN column must convert to Long, or CType throws.
                .lngSYOHN(intI + 1) = CType(dr商品.Item("JAN"), Long)
            Next


            .ShowDialog()
        End With

        ' The image form is disposed after its modal dialog closes.
        objFrm画像Demo.Dispose()
        objFrm画像Demo = Nothing
    End Sub
#End Region

#Region "subｃｓｖ_Write処理"
    ''' <summary>
    ''' Shows a message, opens the save dialog through gobjCommDB, then writes a header line, a
    ''' title row and the selected rows. A status from the dialog picks the message shown when
    ''' nothing is written.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intStatus As Integer
        With gobjCommDB

            If .FncGET_MSG(26, 26) Then
                CntFP1.mcntFPstrMsg = .mstrMsg_1
            End If

            ' メッセージの表示
            CntFP1.cntsubFP_Disp(5)

        End With


        ' Spaces are removed from the header title for the dialog title, and the same rule builds
        ' the file name. A title "X Y" with program ID P gives "XY_P.csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' When gintIniCSV_WRITE_Last is 1, the dialog starts at the folder last written
        ' successfully. Otherwise it starts at the configured CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        ' ダイアログの表示
        gobjCommDB.pfcCSV_Write_Main()
        ' The status is read after pfcCSV_Write_Main returns. 0 means a file was chosen, 1 means
        ' cancel, 2 means the chosen file does not exist, and any other value is an error.
        intStatus = gobjCommDB.mintCSV_Write_Status

        ' The title row is written only after the header line succeeds, and the detail rows only
        ' after both succeed. A failure in either has already shown its own message box.
        If intStatus = 0 Then
            ' ＣＳＶ帳票ヘッダー書込関数
            If fncCSV_Write_Head() Then

                ' ＣＳＶ明細書込関数
                If fncCSV_Write_Item() Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            CntFP1.mcntFPstrMsg = .mstrMsg_1
                        End If

                        ' メッセージの表示
                        CntFP1.cntsubFP_Disp(5)

                    End With

                    ' The last-used folder is updated only after every row was written.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If

            End If

            'ファイル選択ダイアログ　『キャンセル』ボタンを選択時
        ElseIf intStatus = 1 Then


            ' メッセージを出力する
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If

                ' メッセージの表示
                CntFP1.cntsubFP_Disp(5)

            End With


            'ファイル選択ダイアログにて指定したファイルが存在しない場合
        ElseIf intStatus = 2 Then

            ' メッセージを出力する
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If

                ' メッセージの表示
                CntFP1.cntsubFP_Disp(5)

            End With

            'その他のエラー
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If

                ' メッセージの表示
                CntFP1.cntsubFP_Disp(5)

            End With
        End If
    End Sub
#End Region

#Region "帳票ヘッド書込関数"
    ''' <summary>
    ''' Writes a first line made of the space-stripped header title with the program ID in
    ''' parentheses, then calls fncCSV_Write_Title. It returns True only when both writes succeed.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strTmp As String

        ' ヘッダー部はみだし部
        ' プログラムＩＤＤ
        strTmp = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        ' Only this first write passes False as the second argument. All later CSV writes pass
        ' True.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strTmp) = True Then
            ' タイトル必要の場合
            If fncCSV_Write_Title() = True Then
                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)

                End If

            End With
            Return False
        End If
    End Function
#End Region

#Region "タイトル書込関数"
    ''' <summary>
    ''' Builds one CSV row from the 13 heading names in entry 1 of gudt帳票ヘッダー項目Data. Each heading is
    ''' followed by a comma, so the row ends with a comma like the detail rows.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strTitle As String
        Dim intLoop1 As Integer
        intLoop1 = 1

        strTitle = ""

        ' タイトル書き込み
        strTitle = ""
        ' The first two headings carry the axis names, for example "Heading(Name)," so the
        ' rank-letter columns below show which axis they belong to.
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm1 & "(" & gstrNameT & "),"
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm2 & "(" & gstrNameY & "),"

        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm3 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm4 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm5 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm6 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm7 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm8 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm9 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm10 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm11 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm12 & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(intLoop1).mstrHeaderNm13 & ","

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle) = True Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
            End With
            Return False
        End If
    End Function
#End Region

#Region "ＣＳＶ書込"
    ''' <summary>
    ''' Writes one CSV row per row of gdtbMain whose ZONE is selected, in the table's sorted order,
    ''' while driving the panel's progress bar. It stops and returns False at the first failed
    ''' write.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim intMax As Integer
        Dim intI As Integer
        Dim strCsvData As String
        Dim strName As String
        Dim dr商品 As System.Data.DataRow

        intMax = gdtbMain.Rows.Count

        intI = 0

        With gFrmプリント範囲
            ' 進行状況バーの設定
            CntFP1.mcntFPintPbar(0) = intMax - 1
            CntFP1.mcntFPintPbar(1) = 0

            ' 印字対象が一つでもある場合たけＣＳＶ出力
            fncCSV_Write_Item = True

            For intI = 0 To intMax - 1

                CntFP1.mcntFPintPbar(1) = intI
                ' 印刷中バー表示関数
                CntFP1.cntsubFP_Disp(6)

                ' ZONE must convert to an Integer within gblnZone_Flag's bounds. It selects which
                ' rows go out.
                dr商品 = gdtbMain.Rows(intI)

                ' 選択明細を取得
                If gblnZone_Flag(CType(dr商品.Item("ZONE"), Integer)) = True Then
                    strCsvData = ""

                    ' Rank numbers become letters, capital for the vertical axis and lowercase for
                    ' the horizontal. T_RANKU 3 and Y_RANKU 1 give "A,c,".
                    strCsvData = strCsvData & FncRANK_Name(1, CType(dr商品.Item("T_RANKU"), Integer)) & ","
                    strCsvData = strCsvData & FncRANK_Name(2, CType(dr商品.Item("Y_RANKU"), Integer)) & ","

                    strCsvData = strCsvData & Format(CType(dr商品.Item("JAN"), Long), "#0") & ","
                    ' A name holding a comma or a quote is quoted, so that it stays one field.
                    strName = CType(dr商品.Item("NAME"), String)
                    ' Embedded quotes are doubled inside the added quotes. Tea, green becomes
                    ' "Tea, green", and 5" pan becomes "5"" pan".
                    If strName.IndexOfAny(New Char() {","c, """"c}) >= 0 Then strName = """" & strName.Replace("""", """""") & """"
                    strCsvData = strCsvData & strName & ","

                    strCsvData = strCsvData & Format(CType(dr商品.Item("UKIN"), Integer), "#0") & ","
                    strCsvData = strCsvData & Format(CType(dr商品.Item("S_KOSU"), Integer), "#0") & ","
                    strCsvData = strCsvData & Format(CType(dr商品.Item("S_UKEI"), Integer), "#0") & ","
                    strCsvData = strCsvData & Format(CType(dr商品.Item("U_KOSU"), Integer), "#0") & ","
                    strCsvData = strCsvData & Format(CType(dr商品.Item("U_URKEI"), Integer), "###0") & ","
                    ' The rate keeps two decimals, so 12.5 is written as 12.50 and 0.5 as 0.50.
                    strCsvData = strCsvData & Format(CType(dr商品.Item("A_RITU"), Decimal), "###0.00") & ","
                    strCsvData = strCsvData & Format(CType(dr商品.Item("A_KIN"), Integer), "#0") & ","
                    strCsvData = strCsvData & Format(CType(dr商品.Item("Z_KOSU"), Integer), "#0") & ","
                    strCsvData = strCsvData & Format(CType(dr商品.Item("Z_UKEI"), Integer), "#0") & ","

                    ' On a failed write, the error message is shown in a box and the remaining
                    ' rows are not written.
                    If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strCsvData) Then
                    Else
                        With gobjCommDB
                            If .FncGET_MSG(20, 20) Then
                                MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)

                            End If

                        End With
                        Return False
                    End If
                End If
            Next
        End With

        ' Still True when no row matched a selected zone, in which case only the header and title
        ' lines exist.
        Return fncCSV_Write_Item
    End Function
#End Region

#Region "ランク名取得"
    ''' <summary>
    ''' Maps rank 3, 2, 1, 0 to A, B, C, Z for type 1 and to a, b, c, z for any other type. Any
    ''' other rank gives an empty string.
    ''' </summary>
    Private Function FncRANK_Name(ByVal intType As Integer, ByVal intRanku As Integer) As String
        Dim strRanku As String = ""

        If intType = 1 Then
            Select Case intRanku
                Case 3
                    strRanku = "A"
                Case 2
                    strRanku = "B"
                Case 1
                    strRanku = "C"
                Case 0
                    strRanku = "Z"
            End Select
        Else
            Select Case intRanku
                Case 3
                    strRanku = "a"
                Case 2
                    strRanku = "b"
                Case 1
                    strRanku = "c"
                Case 0
                    strRanku = "z"
            End Select
        End If

        Return strRanku
    End Function
#End Region

#Region "ＰＤＦ出力"
    ''' <summary>
    ''' Asks for a PDF file name through the same gobjCommDB dialog used for CSV, shows a message
    ''' for the result and returns the dialog status.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intStatus As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        ' The dialog always starts at the configured PDF folder, and the chosen folder is not
        ' remembered.
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH

        ' Spaces are stripped as for CSV, so a title "X Y" with program ID P gives "XY_P.PDF".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ' ダイアログの表示
        gobjCommDB.pfcCSV_Write_Main()
        intStatus = gobjCommDB.mintCSV_Write_Status

        ' Status 0 shows message 29, 1 shows 22, 2 shows 23, and any other value shows 20. These
        ' IDs differ from the CSV path's 21, 22 and 20 for the same failure statuses.
        If intStatus = 0 Then
            With gobjCommDB
                If .FncGET_MSG(29, 29) Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If

                ' メッセージの表示
                CntFP1.cntsubFP_Disp(5)

            End With


            'ファイル選択ダイアログ　『キャンセル』ボタンを選択時
        ElseIf intStatus = 1 Then

            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If

                ' メッセージの表示
                CntFP1.cntsubFP_Disp(5)

            End With

            'ファイル選択ダイアログにて指定したファイルが存在しない場合
        ElseIf intStatus = 2 Then

            With gobjCommDB
                If .FncGET_MSG(23, 23) Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If
                ' メッセージの表示
                CntFP1.cntsubFP_Disp(5)

            End With

            'その他のエラー
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    CntFP1.mcntFPstrMsg = .mstrMsg_1
                End If

                ' メッセージの表示
                CntFP1.cntsubFP_Disp(5)

            End With
        End If
        ' The status is returned unchanged, and the F7 handler opens the report only when it is 0.
        Return intStatus
    End Function
#End Region

End Class
