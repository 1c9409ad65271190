<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditSqlQuery
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditSqlQuery))
        Me.ZalleviaMESDataSet = New MES4.ZalleviaMESDataSet()
        Me.TblSqlQueryBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TblSqlQueryTableAdapter = New MES4.ZalleviaMESDataSetTableAdapters.tblSqlQueryTableAdapter()
        Me.TableAdapterManager = New MES4.ZalleviaMESDataSetTableAdapters.TableAdapterManager()
        Me.TblSqlQueryBindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorAddNewItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorDeleteItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TblSqlQueryBindingNavigatorSaveItem = New System.Windows.Forms.ToolStripButton()
        Me.dgvSqlQuery = New System.Windows.Forms.DataGridView()
        Me.MClassDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MNoDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShortDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SqlStringDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QueryParameterListDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.TblSqlQueryParameterListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.AnswerParameterListDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DescriptionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MaxRecordsDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TblSqlQueryParameterListTableAdapter = New MES4.ZalleviaMESDataSetTableAdapters.tblSqlQueryParameterListTableAdapter()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.ZalleviaMESDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblSqlQueryBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblSqlQueryBindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TblSqlQueryBindingNavigator.SuspendLayout()
        CType(Me.dgvSqlQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblSqlQueryParameterListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ZalleviaMESDataSet
        '
        Me.ZalleviaMESDataSet.DataSetName = "ZalleviaMESDataSet"
        Me.ZalleviaMESDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'TblSqlQueryBindingSource
        '
        Me.TblSqlQueryBindingSource.DataMember = "tblSqlQuery"
        Me.TblSqlQueryBindingSource.DataSource = Me.ZalleviaMESDataSet
        '
        'TblSqlQueryTableAdapter
        '
        Me.TblSqlQueryTableAdapter.ClearBeforeFill = True
        '
        'TableAdapterManager
        '
        Me.TableAdapterManager.BackupDataSetBeforeUpdate = False
        Me.TableAdapterManager.tblDataTypeTableAdapter = Nothing
        Me.TableAdapterManager.tblSqlQueryParameterListTableAdapter = Nothing
        Me.TableAdapterManager.tblSqlQueryParameterTableAdapter = Nothing
        Me.TableAdapterManager.tblSqlQueryTableAdapter = Me.TblSqlQueryTableAdapter
        Me.TableAdapterManager.UpdateOrder = MES4.ZalleviaMESDataSetTableAdapters.TableAdapterManager.UpdateOrderOption.UpdateInsertDelete
        '
        'TblSqlQueryBindingNavigator
        '
        Me.TblSqlQueryBindingNavigator.AddNewItem = Me.BindingNavigatorAddNewItem
        Me.TblSqlQueryBindingNavigator.BindingSource = Me.TblSqlQueryBindingSource
        Me.TblSqlQueryBindingNavigator.CountItem = Me.BindingNavigatorCountItem
        Me.TblSqlQueryBindingNavigator.DeleteItem = Me.BindingNavigatorDeleteItem
        Me.TblSqlQueryBindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.BindingNavigatorAddNewItem, Me.BindingNavigatorDeleteItem, Me.TblSqlQueryBindingNavigatorSaveItem})
        Me.TblSqlQueryBindingNavigator.Location = New System.Drawing.Point(0, 0)
        Me.TblSqlQueryBindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.TblSqlQueryBindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.TblSqlQueryBindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.TblSqlQueryBindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.TblSqlQueryBindingNavigator.Name = "TblSqlQueryBindingNavigator"
        Me.TblSqlQueryBindingNavigator.PositionItem = Me.BindingNavigatorPositionItem
        Me.TblSqlQueryBindingNavigator.Size = New System.Drawing.Size(882, 25)
        Me.TblSqlQueryBindingNavigator.TabIndex = 0
        Me.TblSqlQueryBindingNavigator.Text = "BindingNavigator1"
        '
        'BindingNavigatorAddNewItem
        '
        Me.BindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorAddNewItem.Image = CType(resources.GetObject("BindingNavigatorAddNewItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorAddNewItem.Name = "BindingNavigatorAddNewItem"
        Me.BindingNavigatorAddNewItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorAddNewItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorAddNewItem.Text = "Neu hinzufügen"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(44, 22)
        Me.BindingNavigatorCountItem.Text = "von {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Die Gesamtanzahl der Elemente."
        '
        'BindingNavigatorDeleteItem
        '
        Me.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorDeleteItem.Image = CType(resources.GetObject("BindingNavigatorDeleteItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem"
        Me.BindingNavigatorDeleteItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorDeleteItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorDeleteItem.Text = "Löschen"
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveFirstItem.Text = "Erste verschieben"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMovePreviousItem.Text = "Vorherige verschieben"
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.AccessibleName = "Position"
        Me.BindingNavigatorPositionItem.AutoSize = False
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(50, 23)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.ToolTipText = "Aktuelle Position"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveNextItem.Text = "Nächste verschieben"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveLastItem.Text = "Letzte verschieben"
        '
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TblSqlQueryBindingNavigatorSaveItem
        '
        Me.TblSqlQueryBindingNavigatorSaveItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblSqlQueryBindingNavigatorSaveItem.Image = CType(resources.GetObject("TblSqlQueryBindingNavigatorSaveItem.Image"), System.Drawing.Image)
        Me.TblSqlQueryBindingNavigatorSaveItem.Name = "TblSqlQueryBindingNavigatorSaveItem"
        Me.TblSqlQueryBindingNavigatorSaveItem.Size = New System.Drawing.Size(23, 22)
        Me.TblSqlQueryBindingNavigatorSaveItem.Text = "Daten speichern"
        '
        'dgvSqlQuery
        '
        Me.dgvSqlQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSqlQuery.AutoGenerateColumns = False
        Me.dgvSqlQuery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSqlQuery.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MClassDataGridViewTextBoxColumn, Me.MNoDataGridViewTextBoxColumn, Me.ShortDataGridViewTextBoxColumn, Me.SqlStringDataGridViewTextBoxColumn, Me.QueryParameterListDataGridViewTextBoxColumn, Me.AnswerParameterListDataGridViewTextBoxColumn, Me.DescriptionDataGridViewTextBoxColumn, Me.MaxRecordsDataGridViewTextBoxColumn})
        Me.dgvSqlQuery.DataSource = Me.TblSqlQueryBindingSource
        Me.dgvSqlQuery.Location = New System.Drawing.Point(0, 28)
        Me.dgvSqlQuery.Name = "dgvSqlQuery"
        Me.dgvSqlQuery.Size = New System.Drawing.Size(876, 551)
        Me.dgvSqlQuery.TabIndex = 1
        '
        'MClassDataGridViewTextBoxColumn
        '
        Me.MClassDataGridViewTextBoxColumn.DataPropertyName = "MClass"
        Me.MClassDataGridViewTextBoxColumn.HeaderText = "MClass"
        Me.MClassDataGridViewTextBoxColumn.Name = "MClassDataGridViewTextBoxColumn"
        '
        'MNoDataGridViewTextBoxColumn
        '
        Me.MNoDataGridViewTextBoxColumn.DataPropertyName = "MNo"
        Me.MNoDataGridViewTextBoxColumn.HeaderText = "MNo"
        Me.MNoDataGridViewTextBoxColumn.Name = "MNoDataGridViewTextBoxColumn"
        '
        'ShortDataGridViewTextBoxColumn
        '
        Me.ShortDataGridViewTextBoxColumn.DataPropertyName = "Short"
        Me.ShortDataGridViewTextBoxColumn.HeaderText = "Short"
        Me.ShortDataGridViewTextBoxColumn.Name = "ShortDataGridViewTextBoxColumn"
        '
        'SqlStringDataGridViewTextBoxColumn
        '
        Me.SqlStringDataGridViewTextBoxColumn.DataPropertyName = "SqlString"
        Me.SqlStringDataGridViewTextBoxColumn.HeaderText = "SqlString"
        Me.SqlStringDataGridViewTextBoxColumn.Name = "SqlStringDataGridViewTextBoxColumn"
        '
        'QueryParameterListDataGridViewTextBoxColumn
        '
        Me.QueryParameterListDataGridViewTextBoxColumn.DataPropertyName = "QueryParameterList"
        Me.QueryParameterListDataGridViewTextBoxColumn.DataSource = Me.TblSqlQueryParameterListBindingSource
        Me.QueryParameterListDataGridViewTextBoxColumn.DisplayMember = "ParameterListName"
        Me.QueryParameterListDataGridViewTextBoxColumn.HeaderText = "QueryParameterList"
        Me.QueryParameterListDataGridViewTextBoxColumn.Name = "QueryParameterListDataGridViewTextBoxColumn"
        Me.QueryParameterListDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.QueryParameterListDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.QueryParameterListDataGridViewTextBoxColumn.ValueMember = "ParameterListId"
        '
        'TblSqlQueryParameterListBindingSource
        '
        Me.TblSqlQueryParameterListBindingSource.DataMember = "tblSqlQueryParameterList"
        Me.TblSqlQueryParameterListBindingSource.DataSource = Me.ZalleviaMESDataSet
        '
        'AnswerParameterListDataGridViewTextBoxColumn
        '
        Me.AnswerParameterListDataGridViewTextBoxColumn.DataPropertyName = "AnswerParameterList"
        Me.AnswerParameterListDataGridViewTextBoxColumn.DataSource = Me.TblSqlQueryParameterListBindingSource
        Me.AnswerParameterListDataGridViewTextBoxColumn.DisplayMember = "ParameterListName"
        Me.AnswerParameterListDataGridViewTextBoxColumn.HeaderText = "AnswerParameterList"
        Me.AnswerParameterListDataGridViewTextBoxColumn.Name = "AnswerParameterListDataGridViewTextBoxColumn"
        Me.AnswerParameterListDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AnswerParameterListDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.AnswerParameterListDataGridViewTextBoxColumn.ValueMember = "ParameterListId"
        '
        'DescriptionDataGridViewTextBoxColumn
        '
        Me.DescriptionDataGridViewTextBoxColumn.DataPropertyName = "Description"
        Me.DescriptionDataGridViewTextBoxColumn.HeaderText = "Description"
        Me.DescriptionDataGridViewTextBoxColumn.Name = "DescriptionDataGridViewTextBoxColumn"
        '
        'MaxRecordsDataGridViewTextBoxColumn
        '
        Me.MaxRecordsDataGridViewTextBoxColumn.DataPropertyName = "MaxRecords"
        Me.MaxRecordsDataGridViewTextBoxColumn.HeaderText = "MaxRecords"
        Me.MaxRecordsDataGridViewTextBoxColumn.Name = "MaxRecordsDataGridViewTextBoxColumn"
        '
        'TblSqlQueryParameterListTableAdapter
        '
        Me.TblSqlQueryParameterListTableAdapter.ClearBeforeFill = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ID"
        Me.DataGridViewTextBoxColumn1.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'EditSqlQuery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvSqlQuery)
        Me.Controls.Add(Me.TblSqlQueryBindingNavigator)
        Me.Name = "EditSqlQuery"
        Me.Size = New System.Drawing.Size(882, 582)
        CType(Me.ZalleviaMESDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblSqlQueryBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblSqlQueryBindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TblSqlQueryBindingNavigator.ResumeLayout(False)
        Me.TblSqlQueryBindingNavigator.PerformLayout()
        CType(Me.dgvSqlQuery, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblSqlQueryParameterListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ZalleviaMESDataSet As MES4.ZalleviaMESDataSet
    Friend WithEvents TblSqlQueryBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TableAdapterManager As MES4.ZalleviaMESDataSetTableAdapters.TableAdapterManager
    Friend WithEvents TblSqlQueryBindingNavigator As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigatorAddNewItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigatorDeleteItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TblSqlQueryBindingNavigatorSaveItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents dgvSqlQuery As System.Windows.Forms.DataGridView
    Friend WithEvents TblSqlQueryParameterListBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TblSqlQueryParameterListTableAdapter As MES4.ZalleviaMESDataSetTableAdapters.tblSqlQueryParameterListTableAdapter
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MClassDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MNoDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShortDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SqlStringDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QueryParameterListDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents AnswerParameterListDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DescriptionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MaxRecordsDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TblSqlQueryTableAdapter As MES4.ZalleviaMESDataSetTableAdapters.tblSqlQueryTableAdapter

End Class
