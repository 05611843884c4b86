<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDatCustomerCare
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDatCustomerCare))
        Me.btnOk = New System.Windows.Forms.Button()
        Me.rtCustomerCare = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'rtCustomerCare
        '
        resources.ApplyResources(Me.rtCustomerCare, "rtCustomerCare")
        Me.rtCustomerCare.BackColor = System.Drawing.SystemColors.MenuBar
        Me.rtCustomerCare.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtCustomerCare.Name = "rtCustomerCare"
        Me.rtCustomerCare.ReadOnly = True
        '
        'FormDatCustomerCare
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.rtCustomerCare)
        Me.Controls.Add(Me.btnOk)
        Me.Name = "FormDatCustomerCare"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents rtCustomerCare As System.Windows.Forms.RichTextBox
End Class
