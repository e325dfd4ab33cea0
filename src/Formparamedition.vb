' A print-layout settings dialog. On load it restores its screen position from an INI file, fills
' its fields (margins, lines per page in each orientation, font name and size) from the shared
' parametat values, and lists every installed font family. OK saves the position, copies each
' field back into parametat, then closes. Cancel only closes.
Imports System.Windows.Forms
Imports System.Drawing.Text

Public Class Formparamedition

    Public Sub chargerparam()
        ' When a key is missing from the INI file, the position falls back to 0, which puts the
        ' form at the screen's top-left corner.
        Me.Top = GetPrivateProfileInt(parametat.sectionini, "formparamedtop", 0, parametat.pointini)
        Me.Left = GetPrivateProfileInt(parametat.sectionini, "formparamedleft", 0, parametat.pointini)
        Btannuler.Top = BtOK.Top
        ' This places Cancel on the same row as OK, with a 20-pixel gap to its left.
        Btannuler.Left = BtOK.Left - Btannuler.Width - 20
        Margehaute.Text = parametat.margehaut
        margebas.Text = parametat.margebas
        LPPPaysage.Text = parametat.lignesparpagepaysage
        LPPPortrait.Text = parametat.lignesparpage
        Cbpolice.Text = parametat.police
        Taillecar.Text = (parametat.taille)
        Margegauche.Text = parametat.margegauche
        Margedroite.Text = parametat.margedroite
        Dim installedFontCollection As InstalledFontCollection = New InstalledFontCollection
        Dim fontFamilies() As FontFamily = installedFontCollection.Families
        For Each f As FontFamily In fontFamilies
            Cbpolice.Items.Add(f.Name)
        Next
        installedFontCollection.Dispose()

    End Sub

    Public Sub enregistrerparam()
        Dim x As Integer
        If Me.WindowState = FormWindowState.Normal Then
            ' The position is saved only if the bottom-right corner lies inside the primary
            ' screen. For example, Top 700 plus Height 400 gives 1100, which exceeds a
            ' 1080-pixel-high screen, so nothing is written.
            If Me.Top + Me.Height < Screen.PrimaryScreen.Bounds.Height And Me.Left + Me.Width < Screen.PrimaryScreen.Bounds.Width Then
                x = WritePrivateProfileString(parametat.sectionini, "formparamedtop", CStr(Me.Top), parametat.pointini)
                x = WritePrivateProfileString(parametat.sectionini, "formparamedleft", CStr(Me.Left), parametat.pointini)
            End If
        End If

        ' Each assignment has its own Try. If one throws, only that setting keeps its old value
        ' and the remaining fields are still copied.
        Try
            parametat.margehaut = Margehaute.Text
        Catch ex As Exception
        End Try
        Try
            parametat.margebas = margebas.Text
        Catch ex As Exception
        End Try
        Try
            parametat.margegauche = Margegauche.Text
        Catch ex As Exception
        End Try
        Try
            parametat.margedroite = Margedroite.Text
        Catch ex As Exception
        End Try
        Try
            parametat.lignesparpagepaysage = LPPPaysage.Text
        Catch ex As Exception
        End Try
        Try
            parametat.lignesparpage = LPPPortrait.Text
        Catch ex As Exception
        End Try
        parametat.police = Cbpolice.Text
        Try
            parametat.taille = Taillecar.Text
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Btannuler_Click(sender As Object, e As EventArgs) Handles Btannuler.Click
        Close()
    End Sub

    Private Sub BtOK_Click(sender As Object, e As EventArgs) Handles BtOK.Click
        ' The values are saved before Close, because the fields are read from the still-open form.
        enregistrerparam()
        Close()
    End Sub

    Private Sub Formparamedition_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        chargerparam()
        Me.Refresh()
    End Sub
End Class
