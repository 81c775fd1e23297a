' Builds a transparent menu overlay that is docked into the Excel window and holds a six-item
' combo box for the analysis sheet. The constructor reads the saved selection index from cell D6
' of that sheet. It fills the list from the base sheet and preselects the matching entry. It then
' wraps each combo box in a ComboBoxEvent tied to the same sheet and cell, and adds it to the
' shared collection. The list items are owner-drawn and centered.
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports System.Runtime.InteropServices
Friend Class MenuOfAnlSheetForm

	''' <summary>
	''' Size captured once at construction and exposed read-only; the gap height starts at 0 and is
	''' not changed here.
	''' </summary>
	Private myInitW As Integer
	Private myInitH As Integer
	Private myInitGapH As Integer

	Friend ReadOnly Property InitW As Integer
		Get
			Return Me.myInitW
		End Get
	End Property

	Friend ReadOnly Property InitH As Integer
		Get
			Return Me.myInitH
		End Get
	End Property

	Friend ReadOnly Property InitGapH As Integer
		Get
			Return Me.myInitGapH
		End Get
	End Property

	Friend Sub New()
		' この呼び出しはデザイナーで必要です。
		InitializeComponent()
		' InitializeComponent() 呼び出しの後で初期化を追加します。
		Me.DoubleBuffered = True

		Dim reoCbo As ComboBoxEvent, wsB As Worksheet, wsT As Worksheet
		Dim shnm As String, swcR As Integer, i As Integer, cmbs As String
		Dim myc As Control, tnm As String, tclr As Color = Color.Green
		Me.myInitW = Me.Width
		Me.myInitH = Me.Height
		Me.myInitGapH = 0

		SharedCommonClass.PreFontZoomA = 100

		' A zero handle leaves the form top-level; otherwise SetParent makes it a child of the
		' Excel window.
		If (SharedCommonClass.ExcelWindowHandle <> IntPtr.Zero) Then
			SharedCommonClass.SetParent(Me.Handle, SharedCommonClass.ExcelWindowHandle)
		End If

		Me.TopMost = True
		' Using the same green as background and transparency key makes the form's background
		' see-through, so only its controls show.
		Me.BackColor = tclr
		Me.TransparencyKey = tclr
		shnm = SharedCommonClass.AnlSheet
		wsB = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.BaseSheet), Worksheet)
		wsT = CType(SharedCommonClass.MyBook.Sheets(shnm), Worksheet)
		' A non-numeric D6, such as a blank or text, is replaced with 0. The sheet is unprotected
		' only around that write.
		If IsNumeric(wsT.Range("D6").Value) = True Then
			swcR = CType(wsT.Range("D6").Value, Integer)
		Else
			swcR = 0
			SharedCommonClass.UnProtectSheet(shnm)
			wsT.Range("D6").Value = swcR
			SharedCommonClass.ProtectSheet(shnm)
		End If

		With Me.ComboBoxAnl
			' Rows 1 to 6 of column J supply the items. The item whose zero-based index equals
			' swcR becomes the text, e.g. D6 = 2 selects the value of J3. An index outside 0 to 5
			' leaves the text unset.
			For i = 0 To 5
				cmbs = CType(wsB.Cells((i + 1), 10).Value, String)
				.Items.Add(cmbs)
				If i = swcR Then
					.Text = cmbs
				End If
			Next
		End With

		wsB.Dispose()
		wsT.Dispose()

		' Only controls whose type name is exactly "ComboBox" are wrapped.
		For Each myc In Me.Controls
			tnm = TypeName(myc)
			Select Case tnm
				Case "ComboBox"
					reoCbo = New ComboBoxEvent With {
					.Control = myc, .SHNM = shnm, .RNG = "D6"
					}
					SharedCommonClass.ComboEventCollection.Add(reoCbo)
			End Select
		Next
	End Sub

	''' <summary>
	''' An index of -1 arrives when there is no item to paint, so nothing is drawn. Centering
	''' example: bounds left 0, width 100 and text width 40 give x = 0 + (100 - 40) / 2 = 30.
	''' </summary>
	Private Sub ComboBoxAnl_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ComboBoxAnl.DrawItem
		If e.Index >= 0 Then
			'アイテムの背景を描画する
			e.DrawBackground()
			'文字列を取得する
			Dim txt As String = Me.ComboBoxAnl.Items(e.Index).ToString()
			'文字列を描画するのに必要な大きさを計算する
			Dim sizeTxt As SizeF = e.Graphics.MeasureString(txt, e.Font)
			'中央に描画するP
			Dim pointX As Single = e.Bounds.Left + (e.Bounds.Width - sizeTxt.Width) / 2
			Dim pointY As Single = e.Bounds.Top + (e.Bounds.Height - sizeTxt.Height) / 2
			'文字列を描画する
			e.Graphics.DrawString(txt, e.Font, System.Drawing.Brushes.Black, pointX, pointY, System.Drawing.StringFormat.GenericDefault)
			'フォーカスを示す四角を描画する
			e.DrawFocusRectangle()
		End If
	End Sub
End Class
