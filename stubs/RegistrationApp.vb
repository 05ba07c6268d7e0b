' Stand-in for the product's registration (RegistrationApp.RegistrationForm), a licence check.
' It stays in force: a plain dialog that always refuses and sets nothing.
Namespace RegistrationApp
    Public Class RegistrationForm
        Inherits Form

        Public Sub New()
            Dim refusal As New Label
            refusal.Dock = DockStyle.Fill
            refusal.Text = "This copy is not registered. Registration is not available here."
            Controls.Add(refusal)
            Text = "Registration"
        End Sub
    End Class
End Namespace
