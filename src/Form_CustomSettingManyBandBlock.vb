''' <summary>
''' Property dialog of a unit whose plan has three band blocks: one tab page per block, each
''' with the controls of Form_CustomSetting, shown read-only.
''' </summary>
Public Class Form_CustomSettingManyBandBlock

    Public Txt_Custom_Names() As TextBox
    Public Txt_Models() As TextBox
    Public Cmb_Custom_Types() As ComboBox
    Public DG_TV_CHs() As DataGridView
    Public Cmb_GP_Indexs() As ComboBox
    Public Btn_Settings() As Button
    Public DG_Bands() As DataGridView
    Public DG_CGs() As DataGridView
    Public Cmb_CH_Nums() As ComboBox

    Private Sub init_control_array_for_CustomSettings()
        ' ReDim takes the upper bound, so 2 gives three slots, 0 to 2, one per tab page.
        Dim temp As Integer = 2
        Dim i As Integer

        ReDim Txt_Custom_Names(temp)
        ReDim Txt_Models(temp)
        ReDim Cmb_Custom_Types(temp)
        ReDim DG_TV_CHs(temp)
        ReDim Cmb_GP_Indexs(temp)
        ReDim Btn_Settings(temp)
        ReDim DG_Bands(temp)
        ReDim DG_CGs(temp)
        ReDim Cmb_CH_Nums(temp)

        ' Every page holds the same control names, so the index is the page's place in TabControl1.
        For i = 0 To temp
            With TabControl1.TabPages(i).Controls
                Txt_Custom_Names(i) = .Item("Txt_Custom_Name")
                Txt_Models(i) = .Item("Txt_Model")
                Cmb_Custom_Types(i) = .Item("Cmb_Custom_Type")
                DG_TV_CHs(i) = .Item("DG_TV_CH")
                Cmb_GP_Indexs(i) = .Item("Cmb_GP_Index")
                Btn_Settings(i) = .Item("Btn_Setting")
                DG_Bands(i) = .Item("DG_Band")
                DG_CGs(i) = .Item("DG_CG")
                Cmb_CH_Nums(i) = .Item("Cmb_CH_Num")
            End With
            AddHandler DG_TV_CHs(i).DataError, AddressOf DG_DataError
            AddHandler DG_Bands(i).DataError, AddressOf DG_DataError
            AddHandler DG_CGs(i).DataError, AddressOf DG_DataError
        Next
    End Sub

    Private Sub Form_CustomSettingManyBandBlock_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Build the arrays first so they are set before Load_CustomSettingManyBandBlock_Job runs.
        init_control_array_for_CustomSettings()
        Load_CustomSettingManyBandBlock_Job()
    End Sub
    Private Sub Btn_SaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_SaveAs.Click
        ' Saves the block of the tab on show.
        Btn_SaveAs_CustomSettingManyBandBlock_Job(TabControl1.SelectedIndex)
    End Sub
    Private Sub Btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Close.Click
        Btn_Close_CustomSettingManyBandBlock_Job()
    End Sub

    ''' <summary>
    ''' With a handler attached, the grid shows no default error dialog for cell values that are not
    ''' in a combo column's Items.
    ''' </summary>
    Private Sub DG_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)

    End Sub

    Private Sub TabPage_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles TabPage1.Paint, TabPage2.Paint, TabPage3.Paint
        DrawRectangle_CustomSettingManyBandBlock(TabControl1.TabPages.IndexOf(sender))
    End Sub

End Class
