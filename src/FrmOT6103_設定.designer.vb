<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOT6103_設定
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtRead_Folder = New System.Windows.Forms.TextBox
        Me.txtRead_Name = New System.Windows.Forms.TextBox
        Me.txtOK_Folder = New System.Windows.Forms.TextBox
        Me.txtOK_Name = New System.Windows.Forms.TextBox
        Me.txtOK_Days = New System.Windows.Forms.TextBox
        Me.txtNG_Folder = New System.Windows.Forms.TextBox
        Me.txtNG_Name = New System.Windows.Forms.TextBox
        Me.txtPrinter = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 300)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 99
        Me.CntFP.TabStop = False
        '
        'Label2 (見出し フォルダ)
        '
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(228, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(500, 24)
        Me.Label2.Text = "フォルダ"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3 (見出し ファイル名)
        '
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(736, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 24)
        Me.Label3.Text = "ファイル名"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4 (見出し 保存日数)
        '
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(904, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 24)
        Me.Label4.Text = "保存日数"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(28, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 28)
        Me.Label1.Text = "読込ファイル :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtRead_Folder
        '
        Me.txtRead_Folder.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRead_Folder.Location = New System.Drawing.Point(228, 69)
        Me.txtRead_Folder.Name = "txtRead_Folder"
        Me.txtRead_Folder.Size = New System.Drawing.Size(500, 26)
        Me.txtRead_Folder.TabIndex = 0
        '
        'txtRead_Name
        '
        Me.txtRead_Name.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRead_Name.Location = New System.Drawing.Point(736, 69)
        Me.txtRead_Name.Name = "txtRead_Name"
        Me.txtRead_Name.Size = New System.Drawing.Size(160, 26)
        Me.txtRead_Name.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(28, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 28)
        Me.Label5.Text = "正常データファイル :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOK_Folder
        '
        Me.txtOK_Folder.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOK_Folder.Location = New System.Drawing.Point(228, 109)
        Me.txtOK_Folder.Name = "txtOK_Folder"
        Me.txtOK_Folder.Size = New System.Drawing.Size(500, 26)
        Me.txtOK_Folder.TabIndex = 2
        '
        'txtOK_Name
        '
        Me.txtOK_Name.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOK_Name.Location = New System.Drawing.Point(736, 109)
        Me.txtOK_Name.Name = "txtOK_Name"
        Me.txtOK_Name.Size = New System.Drawing.Size(160, 26)
        Me.txtOK_Name.TabIndex = 3
        '
        'txtOK_Days
        '
        Me.txtOK_Days.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOK_Days.Location = New System.Drawing.Point(904, 109)
        Me.txtOK_Days.MaxLength = 4
        Me.txtOK_Days.Name = "txtOK_Days"
        Me.txtOK_Days.Size = New System.Drawing.Size(84, 26)
        Me.txtOK_Days.TabIndex = 4
        Me.txtOK_Days.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(28, 148)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(192, 28)
        Me.Label8.Text = "エラーデーターファイル :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNG_Folder
        '
        Me.txtNG_Folder.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNG_Folder.Location = New System.Drawing.Point(228, 149)
        Me.txtNG_Folder.Name = "txtNG_Folder"
        Me.txtNG_Folder.Size = New System.Drawing.Size(500, 26)
        Me.txtNG_Folder.TabIndex = 5
        '
        'txtNG_Name
        '
        Me.txtNG_Name.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNG_Name.Location = New System.Drawing.Point(736, 149)
        Me.txtNG_Name.Name = "txtNG_Name"
        Me.txtNG_Name.Size = New System.Drawing.Size(160, 26)
        Me.txtNG_Name.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(28, 208)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(192, 28)
        Me.Label9.Text = "プリンター :"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPrinter
        '
        Me.txtPrinter.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPrinter.Location = New System.Drawing.Point(228, 209)
        Me.txtPrinter.Name = "txtPrinter"
        Me.txtPrinter.Size = New System.Drawing.Size(500, 26)
        Me.txtPrinter.TabIndex = 7
        '
        'FrmOT6103_設定
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1013, 400)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtPrinter)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtNG_Name)
        Me.Controls.Add(Me.txtNG_Folder)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtOK_Days)
        Me.Controls.Add(Me.txtOK_Name)
        Me.Controls.Add(Me.txtOK_Folder)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtRead_Name)
        Me.Controls.Add(Me.txtRead_Folder)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CntFP)
        Me.KeyPreview = True
        Me.Name = "FrmOT6103_設定"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OT6103 設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtRead_Folder As System.Windows.Forms.TextBox
    Friend WithEvents txtRead_Name As System.Windows.Forms.TextBox
    Friend WithEvents txtOK_Folder As System.Windows.Forms.TextBox
    Friend WithEvents txtOK_Name As System.Windows.Forms.TextBox
    Friend WithEvents txtOK_Days As System.Windows.Forms.TextBox
    Friend WithEvents txtNG_Folder As System.Windows.Forms.TextBox
    Friend WithEvents txtNG_Name As System.Windows.Forms.TextBox
    Friend WithEvents txtPrinter As System.Windows.Forms.TextBox
End Class
