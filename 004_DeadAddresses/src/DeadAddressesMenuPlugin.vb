' Adds a "DeadAddresses" main menu entry on construction and, when a manager clicks it, shows the
' AddressList form modally.
Imports System.Data.OleDb
Public Class DeadAddressesMenuPlugin

    Sub New()

        Dim m As SoldeTec.Menu = SoldeTec.Application.Menus(0)
        SoldeTec.Application.MainMenuItems.Add(New SoldeTec.MainMenuItem("DeadAddresses", "Test1", m.Tag, Me))
        ' OnClick fires for every main menu item, so Startup must filter by name.
        AddHandler SoldeTec.Application.MainMenuItems.OnClick, AddressOf Me.Startup
    End Sub

    Private Sub Startup(ByVal item As SoldeTec.MainMenuItem, ByVal source As Object)
        If item.Name = "DeadAddresses" Then
            If Not SoldeTec.Application.Settings.IsManager Then
                MessageBox.Show("You must have Manager permissions to use this utility")
                Exit Sub
            End If
            Dim frm As New AddressList
            frm.ShowDialog()
            ' ShowDialog blocks, so disposal happens only after the form closes.
            frm.Dispose()
            frm = Nothing
        End If
    End Sub

End Class
