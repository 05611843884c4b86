<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDeltaUpdateConfirmation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDeltaUpdateConfirmation))
        Me.labeldeltaconfirmation02 = New System.Windows.Forms.Label
        Me.btNow = New System.Windows.Forms.Button
        Me.btOnExit = New System.Windows.Forms.Button
        Me.labeldeltaconfirmation01 = New System.Windows.Forms.Label
        Me.labeldeltaconfirmation00 = New System.Windows.Forms.Label
        Me.btCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'labeldeltaconfirmation02
        '
        resources.ApplyResources(Me.labeldeltaconfirmation02, "labeldeltaconfirmation02")
        Me.labeldeltaconfirmation02.Name = "labeldeltaconfirmation02"
        '
        'btNow
        '
        resources.ApplyResources(Me.btNow, "btNow")
        Me.btNow.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btNow.ImageKey = My.Resources.BradalinResource.btNow
        Me.btNow.Name = "btNow"
        Me.btNow.UseVisualStyleBackColor = True
        '
        'btOnExit
        '
        resources.ApplyResources(Me.btOnExit, "btOnExit")
        Me.btOnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btOnExit.Name = "btOnExit"
        Me.btOnExit.UseVisualStyleBackColor = True
        '
        'labeldeltaconfirmation01
        '
        resources.ApplyResources(Me.labeldeltaconfirmation01, "labeldeltaconfirmation01")
        Me.labeldeltaconfirmation01.Name = "labeldeltaconfirmation01"
        '
        'labeldeltaconfirmation00
        '
        resources.ApplyResources(Me.labeldeltaconfirmation00, "labeldeltaconfirmation00")
        Me.labeldeltaconfirmation00.Name = "labeldeltaconfirmation00"
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'FormDeltaUpdateConfirmation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.labeldeltaconfirmation00)
        Me.Controls.Add(Me.labeldeltaconfirmation01)
        Me.Controls.Add(Me.labeldeltaconfirmation02)
        Me.Controls.Add(Me.btOnExit)
        Me.Controls.Add(Me.btNow)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDeltaUpdateConfirmation"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents labeldeltaconfirmation00 As System.Windows.Forms.Label
    Friend WithEvents labeldeltaconfirmation01 As System.Windows.Forms.Label
    Friend WithEvents labeldeltaconfirmation02 As System.Windows.Forms.Label
    Friend WithEvents btNow As System.Windows.Forms.Button
    Friend WithEvents btOnExit As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
End Class
