Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyDialogBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyDialogBox))
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butNo = New System.Windows.Forms.Button()
        Me.butYes = New System.Windows.Forms.Button()
        Me.butRetry = New System.Windows.Forms.Button()
        Me.butAbort = New System.Windows.Forms.Button()
        Me.butIgnore = New System.Windows.Forms.Button()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.ForeColor = System.Drawing.Color.Purple
        Me.lblMessage.Location = New System.Drawing.Point(59, 9)
        Me.lblMessage.MaximumSize = New System.Drawing.Size(300, 0)
        Me.lblMessage.MinimumSize = New System.Drawing.Size(200, 16)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(296, 26)
        Me.lblMessage.TabIndex = 31
        Me.lblMessage.Text = "Message in here sbnfr fn fn fn n fnh fnfghdbhsr rnh her rnh ftn fn f fn ghn n hnh " & _
            "n"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(12, 9)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(32, 32)
        Me.picIcon.TabIndex = 32
        Me.picIcon.TabStop = False
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(425, 44)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(63, 28)
        Me.butOK.TabIndex = 33
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        Me.butOK.Visible = False
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(356, 44)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(63, 28)
        Me.butCancel.TabIndex = 34
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        Me.butCancel.Visible = False
        '
        'butNo
        '
        Me.butNo.Location = New System.Drawing.Point(218, 44)
        Me.butNo.Name = "butNo"
        Me.butNo.Size = New System.Drawing.Size(63, 28)
        Me.butNo.TabIndex = 35
        Me.butNo.Text = "No"
        Me.butNo.UseVisualStyleBackColor = True
        Me.butNo.Visible = False
        '
        'butYes
        '
        Me.butYes.Location = New System.Drawing.Point(287, 44)
        Me.butYes.Name = "butYes"
        Me.butYes.Size = New System.Drawing.Size(63, 28)
        Me.butYes.TabIndex = 36
        Me.butYes.Text = "Yes"
        Me.butYes.UseVisualStyleBackColor = True
        Me.butYes.Visible = False
        '
        'butRetry
        '
        Me.butRetry.Location = New System.Drawing.Point(80, 44)
        Me.butRetry.Name = "butRetry"
        Me.butRetry.Size = New System.Drawing.Size(63, 28)
        Me.butRetry.TabIndex = 39
        Me.butRetry.Text = "Retry"
        Me.butRetry.UseVisualStyleBackColor = True
        Me.butRetry.Visible = False
        '
        'butAbort
        '
        Me.butAbort.Location = New System.Drawing.Point(11, 44)
        Me.butAbort.Name = "butAbort"
        Me.butAbort.Size = New System.Drawing.Size(63, 28)
        Me.butAbort.TabIndex = 38
        Me.butAbort.Text = "Abort"
        Me.butAbort.UseVisualStyleBackColor = True
        Me.butAbort.Visible = False
        '
        'butIgnore
        '
        Me.butIgnore.Location = New System.Drawing.Point(149, 44)
        Me.butIgnore.Name = "butIgnore"
        Me.butIgnore.Size = New System.Drawing.Size(63, 28)
        Me.butIgnore.TabIndex = 37
        Me.butIgnore.Text = "Ignore"
        Me.butIgnore.UseVisualStyleBackColor = True
        Me.butIgnore.Visible = False
        '
        'MyDialogBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(555, 78)
        Me.Controls.Add(Me.butRetry)
        Me.Controls.Add(Me.butAbort)
        Me.Controls.Add(Me.butIgnore)
        Me.Controls.Add(Me.butYes)
        Me.Controls.Add(Me.butNo)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyDialogBox"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Alert"
        Me.TopMost = True
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butNo As System.Windows.Forms.Button
    Friend WithEvents butYes As System.Windows.Forms.Button
    Friend WithEvents butRetry As System.Windows.Forms.Button
    Friend WithEvents butAbort As System.Windows.Forms.Button
    Friend WithEvents butIgnore As System.Windows.Forms.Button
End Class
