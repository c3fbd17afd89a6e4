Namespace Global.Frmプリント範囲

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class mFrmプリント範囲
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
            Me.CntHP = New cntHaedPanel86.cntHeadPanel86()
            Me.CntFP = New cntFkeyPanel86.cntFkeyPanel86()
            Me.txt店舗From = New NnsTextBox.NnsTextBox()
            Me.txt店舗To = New NnsTextBox.NnsTextBox()
            Me.txt日付From = New NnsTextBox.NnsTextBox()
            Me.txt日付To = New NnsTextBox.NnsTextBox()
            Me.txt部門From = New NnsTextBox.NnsTextBox()
            Me.txt部門To = New NnsTextBox.NnsTextBox()
            Me.txt年月日From = New NnsTextBox.NnsTextBox()
            Me.txt年月日To = New NnsTextBox.NnsTextBox()
            Me.txt年月日２From = New NnsTextBox.NnsTextBox()
            Me.txt年月日２To = New NnsTextBox.NnsTextBox()
            Me.SuspendLayout()
            '
            'CntHP
            '
            Me.CntHP.Dock = System.Windows.Forms.DockStyle.Top
            Me.CntHP.Name = "CntHP"
            Me.CntHP.Size = New System.Drawing.Size(800, 80)
            Me.CntHP.TabStop = False
            '
            'CntFP
            '
            Me.CntFP.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.CntFP.Name = "CntFP"
            Me.CntFP.Size = New System.Drawing.Size(800, 93)
            Me.CntFP.TabStop = False
            '
            'txt店舗From ～ txt年月日２To（位置・表示は Load で画面定義から設定）
            '
            Me.txt店舗From.Name = "txt店舗From"
            Me.txt店舗To.Name = "txt店舗To"
            Me.txt日付From.Name = "txt日付From"
            Me.txt日付To.Name = "txt日付To"
            Me.txt部門From.Name = "txt部門From"
            Me.txt部門To.Name = "txt部門To"
            Me.txt年月日From.Name = "txt年月日From"
            Me.txt年月日To.Name = "txt年月日To"
            Me.txt年月日２From.Name = "txt年月日２From"
            Me.txt年月日２To.Name = "txt年月日２To"
            '
            'mFrmプリント範囲
            '
            Me.ClientSize = New System.Drawing.Size(800, 580)
            Me.ControlBox = False
            Me.Controls.Add(Me.txt店舗From)
            Me.Controls.Add(Me.txt店舗To)
            Me.Controls.Add(Me.txt日付From)
            Me.Controls.Add(Me.txt日付To)
            Me.Controls.Add(Me.txt部門From)
            Me.Controls.Add(Me.txt部門To)
            Me.Controls.Add(Me.txt年月日From)
            Me.Controls.Add(Me.txt年月日To)
            Me.Controls.Add(Me.txt年月日２From)
            Me.Controls.Add(Me.txt年月日２To)
            Me.Controls.Add(Me.CntHP)
            Me.Controls.Add(Me.CntFP)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "mFrmプリント範囲"
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = " "
            Me.ResumeLayout(False)

        End Sub
        Public WithEvents CntHP As cntHaedPanel86.cntHeadPanel86
        Public WithEvents CntFP As cntFkeyPanel86.cntFkeyPanel86
        Public WithEvents txt店舗From As NnsTextBox.NnsTextBox
        Public WithEvents txt店舗To As NnsTextBox.NnsTextBox
        Public WithEvents txt日付From As NnsTextBox.NnsTextBox
        Public WithEvents txt日付To As NnsTextBox.NnsTextBox
        Public WithEvents txt部門From As NnsTextBox.NnsTextBox
        Public WithEvents txt部門To As NnsTextBox.NnsTextBox
        Public WithEvents txt年月日From As NnsTextBox.NnsTextBox
        Public WithEvents txt年月日To As NnsTextBox.NnsTextBox
        Public WithEvents txt年月日２From As NnsTextBox.NnsTextBox
        Public WithEvents txt年月日２To As NnsTextBox.NnsTextBox

    End Class

End Namespace
