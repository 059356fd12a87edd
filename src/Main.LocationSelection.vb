' Builds the location picker from the saved entity settings, and keeps each processing row's
' label, button and checkbox in step with its date picker. SetupLocationSelection rebinds
' cmbSelectLocation to a fresh entityList and selects its first item. Each date picker handler
' passes its row's controls and the matching last-processed date of entity to SetButtonAndDate.
Imports AppClassHelper
Imports AppClassHelper.AppClassHelper
Imports AppMethodHelper
Imports AppMethodHelper.AppMethodHelper
Imports AppMethodHelper.MeadowAPIHelper


Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call rebuilds entityList from appSettings.MeadowEntitySettings, so items from an
    ''' earlier call do not carry over.
    ''' </summary>
    Private Sub SetupLocationSelection()

        entityList = New List(Of MeadowEntity)()

        ' Resetting DataSource can raise selection events; this flag marks that window. A caller
        ' that raised the flag keeps it over the whole rebuild.
        Dim saveInit As Boolean = initializing
        initializing = True

        cmbSelectLocation.DataSource = Nothing

        cmbSelectLocation.DataBindings.Clear()

        ' The flag is restored before the rebind below, so binding and selecting the first item
        ' run with the caller's flag value.
        initializing = saveInit

        If appSettings.MeadowEntitySettings IsNot Nothing Then

            For Each x As MeadowEntity In appSettings.MeadowEntitySettings

                entityList.Add(x)

            Next
        End If

        ' With zero entities the list is just the placeholder; with one entity no placeholder is
        ' added and that entity becomes index 0 and is selected; with two there are three items,
        ' the placeholder first.
        If entityList.Count <> 1 Then

            Dim entity As New MeadowEntity With {.EntityName = "<Select Entity>"}

            entityList.Insert(0, entity)

        End If

        cmbSelectLocation.DisplayMember = "EntityName"

        cmbSelectLocation.ValueMember = "EntityName"

        cmbSelectLocation.DataSource = entityList

        If cmbSelectLocation.Items.Count > 0 Then

            cmbSelectLocation.SelectedIndex = 0

        Else

            cmbSelectLocation.SelectedIndex = -1

        End If

    End Sub

    Private Sub dtReceipts_ValueChanged(sender As Object, e As EventArgs) Handles dtReceipts.ValueChanged

        ' The receipts row omits the last argument, so it always takes the default of True.
        SetButtonAndDate(lblReceiptsProcessed, btnProcessReceipts, cbProcessReceipts, entity.ReceiptLastProcessed, dtReceipts)

    End Sub

    Private Sub dtBills_ValueChanged(sender As Object, e As EventArgs) Handles dtBills.ValueChanged

        SetButtonAndDate(lblBillsProcessed, btnProcessBills, cbProcessBills, entity.BillLastProcessed, dtBills, processingBills)

    End Sub

    Private Sub dtVendorCredits_ValueChanged(sender As Object, e As EventArgs) Handles dtVendorCredits.ValueChanged

        SetButtonAndDate(lblVendorCreditsProcessed, btnProcessVendorCredits, cbProcessVendorCredits, entity.BillCreditLastProcessed, dtVendorCredits, processingVendorCredits)

    End Sub

    Private Sub dtCashDrop_ValueChanged(sender As Object, e As EventArgs) Handles dtCashDrop.ValueChanged

        SetButtonAndDate(lblDropProcessed, btnCashDrop, cbCashDrop, entity.DropLastProcessed, dtCashDrop, processingCashDrop)

    End Sub

    Private Sub dtInvAdjustment_ValueChanged(sender As Object, e As EventArgs) Handles dtInvAdjustment.ValueChanged

        SetButtonAndDate(lblInvAdjustmentProcessed, btnInvAdjustment, cbInvAdjustment, entity.InvAdjustLastProcessed, dtInvAdjustment, processingInvAdjustment)

    End Sub

    ''' <summary>
    ''' When processimplemented is False, the row's controls are left exactly as they were.
    ''' </summary>
    Private Sub SetButtonAndDate(ByRef lblProcessed As Label, btnProcess As Button, cbProcess As CheckBox, lastProcessed As DateTime, dtDate As DateTimePicker, Optional processimplemented As Boolean = True)

        If processimplemented = True Then
            lblProcessed.Text = lastProcessed.ToShortDateString

            cbProcess.Checked = False

            ' If the last run was yesterday, adding one day gives today, which is not before
            ' today's date. So unless the picker is checked, the button is disabled and the
            ' checkbox hidden.
            If lastProcessed.AddDays(1) >= Now.Date And dtDate.Checked = False Then
                btnProcess.Enabled = False
                cbProcess.Visible = False

            Else
                btnProcess.Enabled = True
                cbProcess.Visible = True

            End If
        End If

    End Sub


End Class
