''' <summary>
''' Lets the user pick, from the columns currently hidden, which ones to show again. Load fills a
''' grid with a checkbox and the header text for each index in parametat.tableaucolonnessupprimees,
''' looked up in copyorigcontparam. OK appends each checked index and its current width to the
''' shown-column arrays, removes those indices from the hidden list and saves the window placement
''' to the ini file. Cancel closes and leaves all of this unchanged. The layout routine runs on
''' every resize and once more when the form is shown.
''' </summary>
Public Class Formajoutcolonne

    Private Sub Btannuler_Click(sender As Object, e As EventArgs) Handles Btannuler.Click
        Me.Close()
    End Sub

    Private Sub BtOK_Click(sender As Object, e As EventArgs) Handles BtOK.Click
        Dim i, j, k As Integer
        j = 0
        If checkvaliditecolonnes(Nothing) > 0 Then
            i = 0
        End If
        ' Grid row i stands for tableaucolonnessupprimees(i), so the checked rows are added in the
        ' grid's top-to-bottom order.
        For i = 0 To Talrotro1.RowCount - 1
            If Talrotro1.Item(0, i).Value = True Then
                ' The first column restored into an empty list creates both arrays with one slot
                ' each.
                If parametat.tableaucolonnes Is Nothing Then
                    ReDim parametat.tableaucolonnes(0)
                    parametat.tableaucolonnes(0) = parametat.tableaucolonnessupprimees(i)
                    ReDim parametat.largeurcolonnes(0)
                    parametat.largeurcolonnes(0) = copyorigcontparam.Columns(parametat.tableaucolonnes(0)).Width
                Else
                    ReDim Preserve parametat.tableaucolonnes(UBound(parametat.tableaucolonnes) + 1)
                    j = UBound(parametat.tableaucolonnes)
                    parametat.tableaucolonnes(j) = parametat.tableaucolonnessupprimees(i)
                    ' k is the last slot that already has a width. Width slots are filled only
                    ' from k+1, so widths already stored are kept. For example, if three columns
                    ' were shown (k=2), only slot 3 is filled. A non-empty tableaucolonnes needs a
                    ' non-empty largeurcolonnes here.
                    k = UBound(parametat.largeurcolonnes)
                    ReDim Preserve parametat.largeurcolonnes(UBound(parametat.tableaucolonnes))
                    For j = k + 1 To UBound(parametat.tableaucolonnes)
                        parametat.largeurcolonnes(j) = copyorigcontparam.Columns(parametat.tableaucolonnes(j)).Width
                    Next
                    j = UBound(parametat.tableaucolonnes)
                    ' The ancientableau arrays are sized to match tableaucolonnes, but only the
                    ' newest slot is written.
                    ReDim Preserve ancientableau(UBound(parametat.tableaucolonnes))
                    ReDim Preserve ancientableaulargeur(UBound(parametat.tableaucolonnes))
                    ancientableau(j) = parametat.tableaucolonnessupprimees(i)
                    ancientableaulargeur(j) = copyorigcontparam.Columns(parametat.tableaucolonnes(j)).Width
                End If
            End If
        Next
        If checkvaliditecolonnes(Nothing) > 0 Then
            i = 0
        End If
        ' Entries are removed only after the first pass, so that grid row i still matches
        ' tableaucolonnessupprimees(i) while columns are being added. Rows are taken from the
        ' last, so each removal leaves the entries of the rows before it in place.
        For i = Talrotro1.RowCount - 1 To 0 Step -1
            If Talrotro1.Item(0, i).Value = True Then
                If parametat.tableaucolonnessupprimees Is Nothing Then
                Else
                    ' Later entries shift down over slot i, then the array shrinks by one. With
                    ' {4,7,9} and rows 0 and 2 checked, i=2 gives {4,7} and i=0 gives {7}.
                    ' Removing the last entry sets the list to Nothing.
                    For k = i To UBound(parametat.tableaucolonnessupprimees) - 1
                        parametat.tableaucolonnessupprimees(k) = parametat.tableaucolonnessupprimees(k + 1)
                    Next
                    If UBound(parametat.tableaucolonnessupprimees) > 0 Then
                        ReDim Preserve parametat.tableaucolonnessupprimees(UBound(parametat.tableaucolonnessupprimees) - 1)
                    Else
                        parametat.tableaucolonnessupprimees = Nothing
                    End If
                End If
            End If
        Next
        ' Placement is saved only when the bottom-right corner lies inside the primary screen.
        ' Otherwise the previously stored values stay in the file.
        If Me.Top + Height < Screen.PrimaryScreen.Bounds.Height And Me.Left + Width < Screen.PrimaryScreen.Bounds.Width Then
            i = WritePrivateProfileString(parametat.sectionini, "formparamajctop", Me.Top, parametat.pointini)
            i = WritePrivateProfileString(parametat.sectionini, "formparamajcleft", Me.Left, parametat.pointini)
            i = WritePrivateProfileString(parametat.sectionini, "formparamajcwidth", Me.Width, parametat.pointini)
            i = WritePrivateProfileString(parametat.sectionini, "formparamajcheight", Me.Height, parametat.pointini)
        End If
        Me.Close()

    End Sub

    Private Sub Formajoutcolonne_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Rows first, as chargergrilleparam does: Mono's grid fails to clear the columns under
        ' the rows of an earlier showing.
        Talrotro1.Rows.Clear()
        Talrotro1.Columns.Clear()
        Dim dgcheckcolonne As New DataGridViewCheckBoxColumn
        dgcheckcolonne.HeaderText = "Sélectionné"
        dgcheckcolonne.Name = "X"
        dgcheckcolonne.Width = Talrotro1.Width / 5
        dgcheckcolonne.ReadOnly = False
        dgcheckcolonne.FillWeight = 10
        dgcheckcolonne.CellTemplate = New DataGridViewCheckBoxCell
        Talrotro1.Columns.Add(dgcheckcolonne)

        Dim newcol As New DataGridViewTextBoxColumn
        newcol.HeaderText = "Colonne"
        newcol.Name = "LIBELLE"
        newcol.Width = Talrotro1.Width * 8 / 10
        newcol.ReadOnly = False
        newcol.CellTemplate = New DataGridViewTextBoxCell
        Talrotro1.Columns.Add(newcol)
        ' UBound fails on Nothing, so the form must only be opened while at least one column is
        ' hidden.
        For i = 0 To UBound(parametat.tableaucolonnessupprimees)

            Talrotro1.Rows.Add()

            Talrotro1.Item(0, i).Value = False
            Talrotro1.Item(1, i).Value = copyorigcontparam.Columns(parametat.tableaucolonnessupprimees(i)).HeaderText
        Next
        ' Missing keys give position 0,0 and size 375×375. Setting the size raises Resize, which
        ' lays out the controls.
        Me.Top = GetPrivateProfileInt(parametat.sectionini, "formparamajctop", 0, parametat.pointini)
        Me.Left = GetPrivateProfileInt(parametat.sectionini, "formparamajcleft", 0, parametat.pointini)
        Me.Width = GetPrivateProfileInt(parametat.sectionini, "formparamajcwidth", 375, parametat.pointini)
        Me.Height = GetPrivateProfileInt(parametat.sectionini, "formparamajcheight", 375, parametat.pointini)

    End Sub

    Public Sub resizeform()
        Talrotro1.Left = 12
        Talrotro1.Top = 12
        ' The grid keeps a 12-pixel margin and leaves 100 pixels of height for the buttons, which
        ' sit 10 pixels below it.
        Talrotro1.Width = Me.Width - 36
        Talrotro1.Height = Me.Height - 100
        BtOK.Top = Talrotro1.Top + Talrotro1.Height + 10
        BtOK.Left = Talrotro1.Left + Talrotro1.Width - BtOK.Width
        Btannuler.Top = Talrotro1.Top + Talrotro1.Height + 10
        Btannuler.Left = Talrotro1.Left

        If Talrotro1.Columns.Count > 0 Then
            ' The widths come from doubles rounded to integers. A 339-pixel grid gives 68 and 271.
            Talrotro1.Columns(0).Width = Talrotro1.Width / 5
            Talrotro1.Columns(1).Width = Talrotro1.Width * 8 / 10

        End If
    End Sub

    Private Sub Formajoutcolonne_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        resizeform()
    End Sub

    Private Sub Formajoutcolonne_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        resizeform()
    End Sub

End Class
