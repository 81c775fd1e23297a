<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalendarDialogForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalendarDialogForm))
        Me.LBL_PREV = New System.Windows.Forms.Label()
        Me.LBL_SUN = New System.Windows.Forms.Label()
        Me.LBL_MON = New System.Windows.Forms.Label()
        Me.LBL_TUE = New System.Windows.Forms.Label()
        Me.LBL_WED = New System.Windows.Forms.Label()
        Me.LBL_FRI = New System.Windows.Forms.Label()
        Me.LBL_THU = New System.Windows.Forms.Label()
        Me.LBL_SAT = New System.Windows.Forms.Label()
        Me.LBL_NEXT = New System.Windows.Forms.Label()
        Me.LBL_YM = New System.Windows.Forms.Label()
        Me.CBO_YEAR = New System.Windows.Forms.ComboBox()
        Me.CBO_MONTH = New System.Windows.Forms.ComboBox()
        Me.LBL_01 = New System.Windows.Forms.Label()
        Me.LBL_02 = New System.Windows.Forms.Label()
        Me.LBL_03 = New System.Windows.Forms.Label()
        Me.LBL_04 = New System.Windows.Forms.Label()
        Me.LBL_05 = New System.Windows.Forms.Label()
        Me.LBL_06 = New System.Windows.Forms.Label()
        Me.LBL_07 = New System.Windows.Forms.Label()
        Me.LBL_14 = New System.Windows.Forms.Label()
        Me.LBL_13 = New System.Windows.Forms.Label()
        Me.LBL_12 = New System.Windows.Forms.Label()
        Me.LBL_11 = New System.Windows.Forms.Label()
        Me.LBL_10 = New System.Windows.Forms.Label()
        Me.LBL_09 = New System.Windows.Forms.Label()
        Me.LBL_08 = New System.Windows.Forms.Label()
        Me.LBL_21 = New System.Windows.Forms.Label()
        Me.LBL_20 = New System.Windows.Forms.Label()
        Me.LBL_19 = New System.Windows.Forms.Label()
        Me.LBL_18 = New System.Windows.Forms.Label()
        Me.LBL_17 = New System.Windows.Forms.Label()
        Me.LBL_16 = New System.Windows.Forms.Label()
        Me.LBL_15 = New System.Windows.Forms.Label()
        Me.LBL_28 = New System.Windows.Forms.Label()
        Me.LBL_27 = New System.Windows.Forms.Label()
        Me.LBL_26 = New System.Windows.Forms.Label()
        Me.LBL_25 = New System.Windows.Forms.Label()
        Me.LBL_24 = New System.Windows.Forms.Label()
        Me.LBL_23 = New System.Windows.Forms.Label()
        Me.LBL_22 = New System.Windows.Forms.Label()
        Me.LBL_35 = New System.Windows.Forms.Label()
        Me.LBL_34 = New System.Windows.Forms.Label()
        Me.LBL_33 = New System.Windows.Forms.Label()
        Me.LBL_32 = New System.Windows.Forms.Label()
        Me.LBL_31 = New System.Windows.Forms.Label()
        Me.LBL_30 = New System.Windows.Forms.Label()
        Me.LBL_29 = New System.Windows.Forms.Label()
        Me.LBL_42 = New System.Windows.Forms.Label()
        Me.LBL_41 = New System.Windows.Forms.Label()
        Me.LBL_40 = New System.Windows.Forms.Label()
        Me.LBL_39 = New System.Windows.Forms.Label()
        Me.LBL_38 = New System.Windows.Forms.Label()
        Me.LBL_37 = New System.Windows.Forms.Label()
        Me.LBL_36 = New System.Windows.Forms.Label()
        Me.LBL_43 = New System.Windows.Forms.Label()
        Me.LBL_44 = New System.Windows.Forms.Label()
        Me.LBL_45 = New System.Windows.Forms.Label()
        Me.LBL_GUIDE = New System.Windows.Forms.Label()
        Me.LBL_YEAR = New System.Windows.Forms.Label()
        Me.LBL_MONTH = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LBL_PREV
        '
        Me.LBL_PREV.BackColor = System.Drawing.SystemColors.Control
        Me.LBL_PREV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.LBL_PREV, "LBL_PREV")
        Me.LBL_PREV.ForeColor = System.Drawing.SystemColors.Control
        Me.LBL_PREV.Name = "LBL_PREV"
        '
        'LBL_SUN
        '
        Me.LBL_SUN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        resources.ApplyResources(Me.LBL_SUN, "LBL_SUN")
        Me.LBL_SUN.ForeColor = System.Drawing.Color.Red
        Me.LBL_SUN.Name = "LBL_SUN"
        '
        'LBL_MON
        '
        Me.LBL_MON.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        resources.ApplyResources(Me.LBL_MON, "LBL_MON")
        Me.LBL_MON.ForeColor = System.Drawing.Color.Black
        Me.LBL_MON.Name = "LBL_MON"
        '
        'LBL_TUE
        '
        Me.LBL_TUE.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        resources.ApplyResources(Me.LBL_TUE, "LBL_TUE")
        Me.LBL_TUE.ForeColor = System.Drawing.Color.Black
        Me.LBL_TUE.Name = "LBL_TUE"
        '
        'LBL_WED
        '
        Me.LBL_WED.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        resources.ApplyResources(Me.LBL_WED, "LBL_WED")
        Me.LBL_WED.ForeColor = System.Drawing.Color.Black
        Me.LBL_WED.Name = "LBL_WED"
        '
        'LBL_FRI
        '
        Me.LBL_FRI.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        resources.ApplyResources(Me.LBL_FRI, "LBL_FRI")
        Me.LBL_FRI.ForeColor = System.Drawing.Color.Black
        Me.LBL_FRI.Name = "LBL_FRI"
        '
        'LBL_THU
        '
        Me.LBL_THU.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        resources.ApplyResources(Me.LBL_THU, "LBL_THU")
        Me.LBL_THU.ForeColor = System.Drawing.Color.Black
        Me.LBL_THU.Name = "LBL_THU"
        '
        'LBL_SAT
        '
        Me.LBL_SAT.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        resources.ApplyResources(Me.LBL_SAT, "LBL_SAT")
        Me.LBL_SAT.ForeColor = System.Drawing.Color.Blue
        Me.LBL_SAT.Name = "LBL_SAT"
        '
        'LBL_NEXT
        '
        Me.LBL_NEXT.BackColor = System.Drawing.SystemColors.Control
        Me.LBL_NEXT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.LBL_NEXT, "LBL_NEXT")
        Me.LBL_NEXT.ForeColor = System.Drawing.SystemColors.Control
        Me.LBL_NEXT.Name = "LBL_NEXT"
        '
        'LBL_YM
        '
        Me.LBL_YM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        resources.ApplyResources(Me.LBL_YM, "LBL_YM")
        Me.LBL_YM.Name = "LBL_YM"
        '
        'CBO_YEAR
        '
        resources.ApplyResources(Me.CBO_YEAR, "CBO_YEAR")
        Me.CBO_YEAR.FormattingEnabled = True
        Me.CBO_YEAR.Name = "CBO_YEAR"
        '
        'CBO_MONTH
        '
        resources.ApplyResources(Me.CBO_MONTH, "CBO_MONTH")
        Me.CBO_MONTH.FormattingEnabled = True
        Me.CBO_MONTH.Name = "CBO_MONTH"
        '
        'LBL_01
        '
        resources.ApplyResources(Me.LBL_01, "LBL_01")
        Me.LBL_01.Name = "LBL_01"
        '
        'LBL_02
        '
        resources.ApplyResources(Me.LBL_02, "LBL_02")
        Me.LBL_02.Name = "LBL_02"
        '
        'LBL_03
        '
        resources.ApplyResources(Me.LBL_03, "LBL_03")
        Me.LBL_03.Name = "LBL_03"
        '
        'LBL_04
        '
        resources.ApplyResources(Me.LBL_04, "LBL_04")
        Me.LBL_04.Name = "LBL_04"
        '
        'LBL_05
        '
        resources.ApplyResources(Me.LBL_05, "LBL_05")
        Me.LBL_05.Name = "LBL_05"
        '
        'LBL_06
        '
        resources.ApplyResources(Me.LBL_06, "LBL_06")
        Me.LBL_06.Name = "LBL_06"
        '
        'LBL_07
        '
        resources.ApplyResources(Me.LBL_07, "LBL_07")
        Me.LBL_07.Name = "LBL_07"
        '
        'LBL_14
        '
        resources.ApplyResources(Me.LBL_14, "LBL_14")
        Me.LBL_14.Name = "LBL_14"
        '
        'LBL_13
        '
        resources.ApplyResources(Me.LBL_13, "LBL_13")
        Me.LBL_13.Name = "LBL_13"
        '
        'LBL_12
        '
        resources.ApplyResources(Me.LBL_12, "LBL_12")
        Me.LBL_12.Name = "LBL_12"
        '
        'LBL_11
        '
        resources.ApplyResources(Me.LBL_11, "LBL_11")
        Me.LBL_11.Name = "LBL_11"
        '
        'LBL_10
        '
        resources.ApplyResources(Me.LBL_10, "LBL_10")
        Me.LBL_10.Name = "LBL_10"
        '
        'LBL_09
        '
        resources.ApplyResources(Me.LBL_09, "LBL_09")
        Me.LBL_09.Name = "LBL_09"
        '
        'LBL_08
        '
        resources.ApplyResources(Me.LBL_08, "LBL_08")
        Me.LBL_08.Name = "LBL_08"
        '
        'LBL_21
        '
        resources.ApplyResources(Me.LBL_21, "LBL_21")
        Me.LBL_21.Name = "LBL_21"
        '
        'LBL_20
        '
        resources.ApplyResources(Me.LBL_20, "LBL_20")
        Me.LBL_20.Name = "LBL_20"
        '
        'LBL_19
        '
        resources.ApplyResources(Me.LBL_19, "LBL_19")
        Me.LBL_19.Name = "LBL_19"
        '
        'LBL_18
        '
        resources.ApplyResources(Me.LBL_18, "LBL_18")
        Me.LBL_18.Name = "LBL_18"
        '
        'LBL_17
        '
        resources.ApplyResources(Me.LBL_17, "LBL_17")
        Me.LBL_17.Name = "LBL_17"
        '
        'LBL_16
        '
        resources.ApplyResources(Me.LBL_16, "LBL_16")
        Me.LBL_16.Name = "LBL_16"
        '
        'LBL_15
        '
        resources.ApplyResources(Me.LBL_15, "LBL_15")
        Me.LBL_15.Name = "LBL_15"
        '
        'LBL_28
        '
        resources.ApplyResources(Me.LBL_28, "LBL_28")
        Me.LBL_28.Name = "LBL_28"
        '
        'LBL_27
        '
        resources.ApplyResources(Me.LBL_27, "LBL_27")
        Me.LBL_27.Name = "LBL_27"
        '
        'LBL_26
        '
        resources.ApplyResources(Me.LBL_26, "LBL_26")
        Me.LBL_26.Name = "LBL_26"
        '
        'LBL_25
        '
        resources.ApplyResources(Me.LBL_25, "LBL_25")
        Me.LBL_25.Name = "LBL_25"
        '
        'LBL_24
        '
        resources.ApplyResources(Me.LBL_24, "LBL_24")
        Me.LBL_24.Name = "LBL_24"
        '
        'LBL_23
        '
        resources.ApplyResources(Me.LBL_23, "LBL_23")
        Me.LBL_23.Name = "LBL_23"
        '
        'LBL_22
        '
        resources.ApplyResources(Me.LBL_22, "LBL_22")
        Me.LBL_22.Name = "LBL_22"
        '
        'LBL_35
        '
        resources.ApplyResources(Me.LBL_35, "LBL_35")
        Me.LBL_35.Name = "LBL_35"
        '
        'LBL_34
        '
        resources.ApplyResources(Me.LBL_34, "LBL_34")
        Me.LBL_34.Name = "LBL_34"
        '
        'LBL_33
        '
        resources.ApplyResources(Me.LBL_33, "LBL_33")
        Me.LBL_33.Name = "LBL_33"
        '
        'LBL_32
        '
        resources.ApplyResources(Me.LBL_32, "LBL_32")
        Me.LBL_32.Name = "LBL_32"
        '
        'LBL_31
        '
        resources.ApplyResources(Me.LBL_31, "LBL_31")
        Me.LBL_31.Name = "LBL_31"
        '
        'LBL_30
        '
        resources.ApplyResources(Me.LBL_30, "LBL_30")
        Me.LBL_30.Name = "LBL_30"
        '
        'LBL_29
        '
        resources.ApplyResources(Me.LBL_29, "LBL_29")
        Me.LBL_29.Name = "LBL_29"
        '
        'LBL_42
        '
        resources.ApplyResources(Me.LBL_42, "LBL_42")
        Me.LBL_42.Name = "LBL_42"
        '
        'LBL_41
        '
        resources.ApplyResources(Me.LBL_41, "LBL_41")
        Me.LBL_41.Name = "LBL_41"
        '
        'LBL_40
        '
        resources.ApplyResources(Me.LBL_40, "LBL_40")
        Me.LBL_40.Name = "LBL_40"
        '
        'LBL_39
        '
        resources.ApplyResources(Me.LBL_39, "LBL_39")
        Me.LBL_39.Name = "LBL_39"
        '
        'LBL_38
        '
        resources.ApplyResources(Me.LBL_38, "LBL_38")
        Me.LBL_38.Name = "LBL_38"
        '
        'LBL_37
        '
        resources.ApplyResources(Me.LBL_37, "LBL_37")
        Me.LBL_37.Name = "LBL_37"
        '
        'LBL_36
        '
        resources.ApplyResources(Me.LBL_36, "LBL_36")
        Me.LBL_36.Name = "LBL_36"
        '
        'LBL_43
        '
        Me.LBL_43.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.LBL_43, "LBL_43")
        Me.LBL_43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LBL_43.Name = "LBL_43"
        '
        'LBL_44
        '
        resources.ApplyResources(Me.LBL_44, "LBL_44")
        Me.LBL_44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LBL_44.Name = "LBL_44"
        '
        'LBL_45
        '
        resources.ApplyResources(Me.LBL_45, "LBL_45")
        Me.LBL_45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LBL_45.Name = "LBL_45"
        '
        'LBL_GUIDE
        '
        Me.LBL_GUIDE.BackColor = System.Drawing.SystemColors.Control
        Me.LBL_GUIDE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBL_GUIDE.ForeColor = System.Drawing.Color.Green
        resources.ApplyResources(Me.LBL_GUIDE, "LBL_GUIDE")
        Me.LBL_GUIDE.Name = "LBL_GUIDE"
        '
        'LBL_YEAR
        '
        Me.LBL_YEAR.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        resources.ApplyResources(Me.LBL_YEAR, "LBL_YEAR")
        Me.LBL_YEAR.Name = "LBL_YEAR"
        '
        'LBL_MONTH
        '
        Me.LBL_MONTH.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        resources.ApplyResources(Me.LBL_MONTH, "LBL_MONTH")
        Me.LBL_MONTH.Name = "LBL_MONTH"
        '
        'CalendarDialogForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CBO_MONTH)
        Me.Controls.Add(Me.CBO_YEAR)
        Me.Controls.Add(Me.LBL_YEAR)
        Me.Controls.Add(Me.LBL_MONTH)
        Me.Controls.Add(Me.LBL_NEXT)
        Me.Controls.Add(Me.LBL_PREV)
        Me.Controls.Add(Me.LBL_GUIDE)
        Me.Controls.Add(Me.LBL_45)
        Me.Controls.Add(Me.LBL_44)
        Me.Controls.Add(Me.LBL_43)
        Me.Controls.Add(Me.LBL_42)
        Me.Controls.Add(Me.LBL_41)
        Me.Controls.Add(Me.LBL_40)
        Me.Controls.Add(Me.LBL_39)
        Me.Controls.Add(Me.LBL_38)
        Me.Controls.Add(Me.LBL_37)
        Me.Controls.Add(Me.LBL_36)
        Me.Controls.Add(Me.LBL_35)
        Me.Controls.Add(Me.LBL_34)
        Me.Controls.Add(Me.LBL_33)
        Me.Controls.Add(Me.LBL_32)
        Me.Controls.Add(Me.LBL_31)
        Me.Controls.Add(Me.LBL_30)
        Me.Controls.Add(Me.LBL_29)
        Me.Controls.Add(Me.LBL_28)
        Me.Controls.Add(Me.LBL_27)
        Me.Controls.Add(Me.LBL_26)
        Me.Controls.Add(Me.LBL_25)
        Me.Controls.Add(Me.LBL_24)
        Me.Controls.Add(Me.LBL_23)
        Me.Controls.Add(Me.LBL_22)
        Me.Controls.Add(Me.LBL_21)
        Me.Controls.Add(Me.LBL_20)
        Me.Controls.Add(Me.LBL_19)
        Me.Controls.Add(Me.LBL_18)
        Me.Controls.Add(Me.LBL_17)
        Me.Controls.Add(Me.LBL_16)
        Me.Controls.Add(Me.LBL_15)
        Me.Controls.Add(Me.LBL_14)
        Me.Controls.Add(Me.LBL_13)
        Me.Controls.Add(Me.LBL_12)
        Me.Controls.Add(Me.LBL_11)
        Me.Controls.Add(Me.LBL_10)
        Me.Controls.Add(Me.LBL_09)
        Me.Controls.Add(Me.LBL_08)
        Me.Controls.Add(Me.LBL_07)
        Me.Controls.Add(Me.LBL_06)
        Me.Controls.Add(Me.LBL_05)
        Me.Controls.Add(Me.LBL_04)
        Me.Controls.Add(Me.LBL_03)
        Me.Controls.Add(Me.LBL_02)
        Me.Controls.Add(Me.LBL_01)
        Me.Controls.Add(Me.LBL_SAT)
        Me.Controls.Add(Me.LBL_FRI)
        Me.Controls.Add(Me.LBL_THU)
        Me.Controls.Add(Me.LBL_WED)
        Me.Controls.Add(Me.LBL_TUE)
        Me.Controls.Add(Me.LBL_MON)
        Me.Controls.Add(Me.LBL_SUN)
        Me.Controls.Add(Me.LBL_YM)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalendarDialogForm"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LBL_PREV As System.Windows.Forms.Label
    Friend WithEvents LBL_SUN As System.Windows.Forms.Label
    Friend WithEvents LBL_MON As System.Windows.Forms.Label
    Friend WithEvents LBL_TUE As System.Windows.Forms.Label
    Friend WithEvents LBL_WED As System.Windows.Forms.Label
    Friend WithEvents LBL_FRI As System.Windows.Forms.Label
    Friend WithEvents LBL_THU As System.Windows.Forms.Label
    Friend WithEvents LBL_SAT As System.Windows.Forms.Label
    Friend WithEvents LBL_NEXT As System.Windows.Forms.Label
    Friend WithEvents LBL_YM As System.Windows.Forms.Label
    Friend WithEvents CBO_YEAR As System.Windows.Forms.ComboBox
    Friend WithEvents CBO_MONTH As System.Windows.Forms.ComboBox
    Friend WithEvents LBL_01 As System.Windows.Forms.Label
    Friend WithEvents LBL_02 As System.Windows.Forms.Label
    Friend WithEvents LBL_03 As System.Windows.Forms.Label
    Friend WithEvents LBL_04 As System.Windows.Forms.Label
    Friend WithEvents LBL_05 As System.Windows.Forms.Label
    Friend WithEvents LBL_06 As System.Windows.Forms.Label
    Friend WithEvents LBL_07 As System.Windows.Forms.Label
    Friend WithEvents LBL_14 As System.Windows.Forms.Label
    Friend WithEvents LBL_13 As System.Windows.Forms.Label
    Friend WithEvents LBL_12 As System.Windows.Forms.Label
    Friend WithEvents LBL_11 As System.Windows.Forms.Label
    Friend WithEvents LBL_10 As System.Windows.Forms.Label
    Friend WithEvents LBL_09 As System.Windows.Forms.Label
    Friend WithEvents LBL_08 As System.Windows.Forms.Label
    Friend WithEvents LBL_21 As System.Windows.Forms.Label
    Friend WithEvents LBL_20 As System.Windows.Forms.Label
    Friend WithEvents LBL_19 As System.Windows.Forms.Label
    Friend WithEvents LBL_18 As System.Windows.Forms.Label
    Friend WithEvents LBL_17 As System.Windows.Forms.Label
    Friend WithEvents LBL_16 As System.Windows.Forms.Label
    Friend WithEvents LBL_15 As System.Windows.Forms.Label
    Friend WithEvents LBL_28 As System.Windows.Forms.Label
    Friend WithEvents LBL_27 As System.Windows.Forms.Label
    Friend WithEvents LBL_26 As System.Windows.Forms.Label
    Friend WithEvents LBL_25 As System.Windows.Forms.Label
    Friend WithEvents LBL_24 As System.Windows.Forms.Label
    Friend WithEvents LBL_23 As System.Windows.Forms.Label
    Friend WithEvents LBL_22 As System.Windows.Forms.Label
    Friend WithEvents LBL_35 As System.Windows.Forms.Label
    Friend WithEvents LBL_34 As System.Windows.Forms.Label
    Friend WithEvents LBL_33 As System.Windows.Forms.Label
    Friend WithEvents LBL_32 As System.Windows.Forms.Label
    Friend WithEvents LBL_31 As System.Windows.Forms.Label
    Friend WithEvents LBL_30 As System.Windows.Forms.Label
    Friend WithEvents LBL_29 As System.Windows.Forms.Label
    Friend WithEvents LBL_42 As System.Windows.Forms.Label
    Friend WithEvents LBL_41 As System.Windows.Forms.Label
    Friend WithEvents LBL_40 As System.Windows.Forms.Label
    Friend WithEvents LBL_39 As System.Windows.Forms.Label
    Friend WithEvents LBL_38 As System.Windows.Forms.Label
    Friend WithEvents LBL_37 As System.Windows.Forms.Label
    Friend WithEvents LBL_36 As System.Windows.Forms.Label
    Friend WithEvents LBL_43 As System.Windows.Forms.Label
    Friend WithEvents LBL_44 As System.Windows.Forms.Label
    Friend WithEvents LBL_45 As System.Windows.Forms.Label
    Friend WithEvents LBL_GUIDE As System.Windows.Forms.Label
    Friend WithEvents LBL_YEAR As System.Windows.Forms.Label
    Friend WithEvents LBL_MONTH As System.Windows.Forms.Label
End Class
