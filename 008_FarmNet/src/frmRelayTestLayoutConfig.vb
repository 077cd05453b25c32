''' <summary>
''' Lets the user choose how many relay rows and how many relays per row the relay test layout uses,
''' picking from fixed option lists bound to two combo boxes. On load, the form sets its captions
''' through Language, binds the lists and shows the focused house's current layout in the combos,
''' keeping that layout in m_objLayout. Both save buttons check both combos with TryReadOption,
''' write the values onto m_objLayout and assign it back to the focused house; the second button
''' then closes the form.
''' </summary>
Public Class frmRelayTestLayoutConfig

    Dim m_listIntNumberOfRelaysInRowOptios As New List(Of Byte) From {5, 10, 15, 20}
    Dim m_listIntNumberOfRowToDisplayOptios As New List(Of Byte) From {2, 4, 5, 8, 10}

    Dim m_objLayout As RelayTestFormLayout


    Private Sub frmRelayTestLayoutConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        btnCancel.Text = Language("COMMON_Cancel")
        btnSave.Text = Language("COMMON_Save")
        btnSaveClose.Text = Language("COMMON_Save") & " " & Language("COMMON_AND") & " " & Language("COMMON_Close")
        Me.Text = Language("COMMON_RelayTestLaoutTitle")

        lblRow.Text = Language("COMMON_RelayTestLaoutRow")
        lblCol.Text = Language("COMMON_RelayTestLaoutCol")

        cmbNumberOfRelays.DataSource = m_listIntNumberOfRelaysInRowOptios
        cmbNumberOfRows.DataSource = m_listIntNumberOfRowToDisplayOptios

        ' Save handlers write into this object, so they rely on Load having run first.
        m_objLayout = mySite.m_objHouseInFocus.Value.RelayTestFormLayout

        cmbNumberOfRelays.Text = m_objLayout.NumberOfRelaysColumnsToDisplay

        cmbNumberOfRows.Text = m_objLayout.NumberOfRelaysRowSToDisplay

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' The combo boxes also accept typed values, so only text that matches an offered option is saved.
        Dim shtRows As Short
        Dim shtCols As Short
        ' OrElse stops at the first invalid combo, so only that combo gets the beep and focus, and
        ' nothing is written unless both values pass.
        If Not TryReadOption(cmbNumberOfRows, m_listIntNumberOfRowToDisplayOptios, shtRows) OrElse
           Not TryReadOption(cmbNumberOfRelays, m_listIntNumberOfRelaysInRowOptios, shtCols) Then Exit Sub
        m_objLayout.NumberOfRelaysRowSToDisplay = shtRows
        m_objLayout.NumberOfRelaysColumnsToDisplay = shtCols
        mySite.m_objHouseInFocus.Value.RelayTestFormLayout = m_objLayout
    End Sub

    Private Sub btnSaveClose_Click(sender As Object, e As EventArgs) Handles btnSaveClose.Click
        Dim shtRows As Short
        Dim shtCols As Short
        If Not TryReadOption(cmbNumberOfRows, m_listIntNumberOfRowToDisplayOptios, shtRows) OrElse
           Not TryReadOption(cmbNumberOfRelays, m_listIntNumberOfRelaysInRowOptios, shtCols) Then Exit Sub
        m_objLayout.NumberOfRelaysRowSToDisplay = shtRows
        m_objLayout.NumberOfRelaysColumnsToDisplay = shtCols
        mySite.m_objHouseInFocus.Value.RelayTestFormLayout = m_objLayout
        Me.Close()
    End Sub

    ''' <summary>
    ''' The range check runs before CByte, so text like "300" parses but returns False instead of
    ''' overflowing; on failure, value may still hold the parsed number.
    ''' </summary>
    Private Function TryReadOption(cmb As ComboBox, options As List(Of Byte), ByRef value As Short) As Boolean
        If Short.TryParse(cmb.Text, value) AndAlso value >= 0 AndAlso value <= Byte.MaxValue AndAlso
           options.Contains(CByte(value)) Then Return True
        System.Media.SystemSounds.Beep.Play()
        cmb.Focus()
        cmb.SelectAll()
        Return False
    End Function

    ''' <summary>
    ''' Closes without writing the combo values to m_objLayout.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
