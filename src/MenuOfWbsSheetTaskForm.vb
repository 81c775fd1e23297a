' Builds the task-level menu for the WBS sheet, parented to Excel like the main menu and keyed to
' a transparent green background. The constructor reads the current task number from cell G6 of
' the WBS sheet, writing 0 there if the cell is not numeric. It fills the combo box with eight
' labels from the base sheet and selects the one matching that number. Every button and every
' combo box is then wrapped in an event object stored in a shared collection; the combo wrapper is
' told the sheet name and G6 so it can write back there. The combo box is owner-drawn with centred
' text.
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports NetOffice.OfficeApi
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Friend Class MenuOfWbsSheetTaskForm

    Private myInitW As Integer
    Private myInitH As Integer
    Private myInitGapH As Integer

    Friend ReadOnly Property InitW() As Integer
        Get
            Return myInitW
        End Get
    End Property

    Friend ReadOnly Property InitH() As Integer
        Get
            Return myInitH
        End Get
    End Property

    Friend ReadOnly Property InitGapH() As Integer
        Get
            Return myInitGapH
        End Get
    End Property

#Disable Warning IDE0051 ' 使われていないプライベートメンバーを削除
    Friend Sub New()
#Enable Warning IDE0051 ' 使われていないプライベートメンバーを削除

        '自動的に追加された呼び出し
        InitializeComponent()

        'ちらつき抑制
        DoubleBuffered = True

        '変数宣言
        Dim MyBase_SH As Worksheet
        Dim MySH As Worksheet
        Dim myTtlName As String
        Dim TscNo As Integer

        'フォームサイズ記録
        myInitW = Me.Width
        myInitH = Me.Height

        myInitGapH = 0

        '画面設定のbase幅
        SharedCommonClass.PreFontZoomT = 100

        '親ウィンドウ設定
        If SharedCommonClass.ExcelWindowHandle <> IntPtr.Zero Then
            SharedCommonClass.SetParent(Me.Handle, SharedCommonClass.ExcelWindowHandle)
        End If

        TopMost = True

        'Excelと同じ背景色を設定:MSO_THEME_COLOR_BACKGROUND_1への対処
        Dim myColor As System.Drawing.Color = System.Drawing.Color.Green
        Me.BackColor = myColor
        Me.TransparencyKey = myColor

        ' The WBS sheet name is kept in a local because the combo wrapper needs it after the loop.
        myTtlName = SharedCommonClass.WbsSheet

        'リボン非表示時の対策 Ver.3.1.4
        With SharedCommonClass.MyBook
            MyBase_SH = .Sheets(SharedCommonClass.BaseSheet)
            MySH = .Sheets(myTtlName)
        End With

        'WBSシートのコントロール領域に現在のTask番号を表示
        If IsNumeric(MySH.Range("G6").Value) Then
            ' G6 holds the task index used to pick the combo entry; a value of 3 selects the label
            ' from row 4 of the base sheet.
            TscNo = CInt(MySH.Range("G6").Value)
        Else
            TscNo = 0
            ' The sheet is unprotected only around the write of the default 0 and protected again
            ' straight after.
            SharedCommonClass.UnProtectSheet(myTtlName)
            MySH.Range("G6").Value = TscNo
            SharedCommonClass.ProtectSheet(myTtlName)
        End If

        With ComboBoxWbs
            For I As Integer = 0 To 7
                Dim MyVal As String = MyBase_SH.Cells(I + 1, 9).Value
                .Items.Add(MyVal)
                If I = TscNo Then
                    .Text = MyVal
                End If
            Next
        End With

        ' Both sheet wrappers are released once the labels are read; nothing after this touches
        ' them.
        MyBase_SH.Dispose()
        MySH.Dispose()


        Button5.BackColor = Drawing.ColorTranslator.FromOle(SharedCommonClass.MenuWbsTColor)
        Button5.FlatAppearance.BorderColor = myColor
        ' Button6 copies Button5's colour, which comes from an OLE colour value converted to a
        ' .NET Color.
        Button6.BackColor = Button5.BackColor
        Button6.FlatAppearance.BorderColor = myColor

        'フォームのコントロールに対する繰り返し処理
        For Each Ctl As Control In Me.Controls

            Select Case TypeName(Ctl)

                Case "Button"


                    ' Unlike the main menu, every Button on this form gets a level up/down
                    ' wrapper, whatever its name.
                    Dim ButtonOfLevelUpDown As New ButtonOfLevelUpDownEvent

                    ButtonOfLevelUpDown.Control = Ctl

                    SharedCommonClass.ButtonEventCollection.Add(ButtonOfLevelUpDown)

                Case "ComboBox"

                    Dim ComboWbs As New ComboBoxEvent()

                    ComboWbs.Control = Ctl
                    ComboWbs.SHNM = myTtlName
                    ComboWbs.RNG = "G6"

                    SharedCommonClass.ComboEventCollection.Add(ComboWbs)

            End Select

        Next

    End Sub

    Private Sub ComboBoxWbs_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBoxWbs.DrawItem
        ' A negative index means there is no item to paint, so drawing is skipped.
        If e.Index < 0 Then Return
        'BackColorが選択された状態ならBackColorを変更する
        e.DrawBackground()
        'Itemsの中身を描画する
        Dim itemText As String = ComboBoxWbs.Items(e.Index).ToString()
        Dim textSize As SizeF = e.Graphics.MeasureString(itemText, e.Font)
        ' Centres the text in the item box: with a 100-pixel-wide box and 40-pixel-wide text, x is
        ' Left + 30.
        Dim x As Single = e.Bounds.Left + (e.Bounds.Width - textSize.Width) / 2
        Dim y As Single = e.Bounds.Top + (e.Bounds.Height - textSize.Height) / 2
        ' Text is always drawn in black, whatever the selection state.
        e.Graphics.DrawString(itemText, e.Font, Brushes.Black, x, y, StringFormat.GenericDefault)
        'フォーカスされて枠線を描画する場合
        e.DrawFocusRectangle()
    End Sub

End Class
