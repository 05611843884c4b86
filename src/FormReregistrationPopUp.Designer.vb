<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReregistrationPopUp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormReregistrationPopUp))
        Me.labelRegistration = New System.Windows.Forms.Label()
        Me.labelOldUpdate = New System.Windows.Forms.Label()
        Me.btOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'labelRegistration
        '
        resources.ApplyResources(Me.labelRegistration, "labelRegistration")
        Me.labelRegistration.ImageKey = My.Resources.BradalinResource.labelRegistration
        Me.labelRegistration.Name = "labelRegistration"
        '
        'labelOldUpdate
        '
        resources.ApplyResources(Me.labelOldUpdate, "labelOldUpdate")
        Me.labelOldUpdate.ImageKey = My.Resources.BradalinResource.labelOldUpdate
        Me.labelOldUpdate.Name = "labelOldUpdate"
        '
        'btOk
        '
        Me.btOk.ImageKey = My.Resources.BradalinResource.btOk
        resources.ApplyResources(Me.btOk, "btOk")
        Me.btOk.Name = "btOk"
        Me.btOk.UseVisualStyleBackColor = True
        '
        'FormReregistrationPopUp
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.labelOldUpdate)
        Me.Controls.Add(Me.labelRegistration)
        Me.Name = "FormReregistrationPopUp"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelRegistration As System.Windows.Forms.Label
    Friend WithEvents labelOldUpdate As System.Windows.Forms.Label
    Friend WithEvents btOk As System.Windows.Forms.Button
End Class
