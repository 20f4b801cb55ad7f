''' <summary>
''' Contrast check, never shown: isOn holds "1" with a readable BackColor when Windows' high
''' contrast is on, else "0".
''' </summary>
Public Class Form4
    Inherits System.Windows.Forms.Form

    Friend WithEvents isOn As New Label With {.Text = "0"}

    Public Sub checkContrast()
        On Error Resume Next
        If SystemInformation.HighContrast Then
            isOn.Text = "1"
            BackColor = SystemColors.Window
        Else
            isOn.Text = "0"
        End If
    End Sub
End Class
