<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditSqlParameter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditSqlParameter))
        Me.ZalleviaMESDataSet = New MES4.ZalleviaMESDataSet()
        Me.TblSqlQueryParameterListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TblSqlQueryParameterListTableAdapter = New MES4.ZalleviaMESDataSetTableAdapters.tblSqlQueryParameterListTableAdapter()
        Me.TableAdapterManager = New MES4.ZalleviaMESDataSetTableAdapters.TableAdapterManager()
        Me.TblSqlQueryParameterTableAdapter = New MES4.ZalleviaMESDataSetTableAdapters.tblSqlQueryParameterTableAdapter()
        Me.TblSqlQueryParameterListBindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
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
        Me.TblSqlQueryParameterListBindingNavigatorSaveItem = New System.Windows.Forms.ToolStripButton()
        Me.TblSqlQueryParameterListDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TblSqlQueryParameterBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TblSqlQueryParameterDataGridView = New System.Windows.Forms.DataGridView()
        Me.TblDataTypeBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TblDataTypeTableAdapter = New MES4.ZalleviaMESDataSetTableAdapters.tblDataTypeTableAdapter()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Step7_Address = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.ZalleviaMESDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblSqlQueryParameterListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblSqlQueryParameterListBindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TblSqlQueryParameterListBindingNavigator.SuspendLayout()
        CType(Me.TblSqlQueryParameterListDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblSqlQueryParameterBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblSqlQueryParameterDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TblDataTypeBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ZalleviaMESDataSet
        '
        Me.ZalleviaMESDataSet.DataSetName = "ZalleviaMESDataSet"
        Me.ZalleviaMESDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'TblSqlQueryParameterListBindingSource
        '
        Me.TblSqlQueryParameterListBindingSource.DataMember = "tblSqlQueryParameterList"
        Me.TblSqlQueryParameterListBindingSource.DataSource = Me.ZalleviaMESDataSet
        '
        'TblSqlQueryParameterListTableAdapter
        '
        Me.TblSqlQueryParameterListTableAdapter.ClearBeforeFill = True
        '
        'TableAdapterManager
        '
        Me.TableAdapterManager.BackupDataSetBeforeUpdate = False
        Me.TableAdapterManager.tblSqlQueryParameterListTableAdapter = Me.TblSqlQueryParameterListTableAdapter
        Me.TableAdapterManager.tblSqlQueryParameterTableAdapter = Me.TblSqlQueryParameterTableAdapter
        Me.TableAdapterManager.tblSqlQueryTableAdapter = Nothing
        Me.TableAdapterManager.UpdateOrder = MES4.ZalleviaMESDataSetTableAdapters.TableAdapterManager.UpdateOrderOption.InsertUpdateDelete
        '
        'TblSqlQueryParameterTableAdapter
        '
        Me.TblSqlQueryParameterTableAdapter.ClearBeforeFill = True
        '
        'TblSqlQueryParameterListBindingNavigator
        '
        Me.TblSqlQueryParameterListBindingNavigator.AddNewItem = Me.BindingNavigatorAddNewItem
        Me.TblSqlQueryParameterListBindingNavigator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblSqlQueryParameterListBindingNavigator.BindingSource = Me.TblSqlQueryParameterListBindingSource
        Me.TblSqlQueryParameterListBindingNavigator.CountItem = Me.BindingNavigatorCountItem
        Me.TblSqlQueryParameterListBindingNavigator.DeleteItem = Me.BindingNavigatorDeleteItem
        Me.TblSqlQueryParameterListBindingNavigator.Dock = System.Windows.Forms.DockStyle.None
        Me.TblSqlQueryParameterListBindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.BindingNavigatorAddNewItem, Me.BindingNavigatorDeleteItem, Me.TblSqlQueryParameterListBindingNavigatorSaveItem})
        Me.TblSqlQueryParameterListBindingNavigator.Location = New System.Drawing.Point(0, 0)
        Me.TblSqlQueryParameterListBindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.TblSqlQueryParameterListBindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.TblSqlQueryParameterListBindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.TblSqlQueryParameterListBindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.TblSqlQueryParameterListBindingNavigator.Name = "TblSqlQueryParameterListBindingNavigator"
        Me.TblSqlQueryParameterListBindingNavigator.PositionItem = Me.BindingNavigatorPositionItem
        Me.TblSqlQueryParameterListBindingNavigator.Size = New System.Drawing.Size(287, 25)
        Me.TblSqlQueryParameterListBindingNavigator.TabIndex = 0
        Me.TblSqlQueryParameterListBindingNavigator.Text = "BindingNavigator1"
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
        'TblSqlQueryParameterListBindingNavigatorSaveItem
        '
        Me.TblSqlQueryParameterListBindingNavigatorSaveItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TblSqlQueryParameterListBindingNavigatorSaveItem.Image = CType(resources.GetObject("TblSqlQueryParameterListBindingNavigatorSaveItem.Image"), System.Drawing.Image)
        Me.TblSqlQueryParameterListBindingNavigatorSaveItem.Name = "TblSqlQueryParameterListBindingNavigatorSaveItem"
        Me.TblSqlQueryParameterListBindingNavigatorSaveItem.Size = New System.Drawing.Size(23, 22)
        Me.TblSqlQueryParameterListBindingNavigatorSaveItem.Text = "Daten speichern"
        '
        'TblSqlQueryParameterListDataGridView
        '
        Me.TblSqlQueryParameterListDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TblSqlQueryParameterListDataGridView.AutoGenerateColumns = False
        Me.TblSqlQueryParameterListDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TblSqlQueryParameterListDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.TblSqlQueryParameterListDataGridView.DataSource = Me.TblSqlQueryParameterListBindingSource
        Me.TblSqlQueryParameterListDataGridView.Location = New System.Drawing.Point(0, 28)
        Me.TblSqlQueryParameterListDataGridView.Name = "TblSqlQueryParameterListDataGridView"
        Me.TblSqlQueryParameterListDataGridView.Size = New System.Drawing.Size(300, 532)
        Me.TblSqlQueryParameterListDataGridView.TabIndex = 1
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ParameterListId"
        Me.DataGridViewTextBoxColumn1.HeaderText = "ParameterListId"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "ParameterListName"
        Me.DataGridViewTextBoxColumn2.HeaderText = "ParameterListName"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'TblSqlQueryParameterBindingSource
        '
        Me.TblSqlQueryParameterBindingSource.DataMember = "tblSqlQueryParameterList_tblSqlQueryParameter"
        Me.TblSqlQueryParameterBindingSource.DataSource = Me.TblSqlQueryParameterListBindingSource
        '
        'TblSqlQueryParameterDataGridView
        '
        Me.TblSqlQueryParameterDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblSqlQueryParameterDataGridView.AutoGenerateColumns = False
        Me.TblSqlQueryParameterDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TblSqlQueryParameterDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.Step7_Address})
        Me.TblSqlQueryParameterDataGridView.DataSource = Me.TblSqlQueryParameterBindingSource
        Me.TblSqlQueryParameterDataGridView.Location = New System.Drawing.Point(306, 28)
        Me.TblSqlQueryParameterDataGridView.Name = "TblSqlQueryParameterDataGridView"
        Me.TblSqlQueryParameterDataGridView.Size = New System.Drawing.Size(608, 532)
        Me.TblSqlQueryParameterDataGridView.TabIndex = 2
        '
        'TblDataTypeBindingSource
        '
        Me.TblDataTypeBindingSource.DataMember = "tblDataType"
        Me.TblDataTypeBindingSource.DataSource = Me.ZalleviaMESDataSet
        '
        'TblDataTypeTableAdapter
        '
        Me.TblDataTypeTableAdapter.ClearBeforeFill = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "ID"
        Me.DataGridViewTextBoxColumn3.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "ParameterId"
        Me.DataGridViewTextBoxColumn4.HeaderText = "ParameterId"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "ParameterListId"
        Me.DataGridViewTextBoxColumn5.HeaderText = "ParameterListId"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "ParameterName"
        Me.DataGridViewTextBoxColumn6.HeaderText = "ParameterName"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "Type"
        Me.DataGridViewTextBoxColumn7.HeaderText = "Type"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "StringLength"
        Me.DataGridViewTextBoxColumn8.HeaderText = "StringLength"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.DataPropertyName = "CoDeSysV3_Address"
        Me.DataGridViewTextBoxColumn9.HeaderText = "CoDeSysV3_Address"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        '
        'Step7_Address
        '
        Me.Step7_Address.DataPropertyName = "Step7_Address"
        Me.Step7_Address.HeaderText = "Step7_Address"
        Me.Step7_Address.Name = "Step7_Address"
        '
        'EditSqlParameter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TblSqlQueryParameterDataGridView)
        Me.Controls.Add(Me.TblSqlQueryParameterListDataGridView)
        Me.Controls.Add(Me.TblSqlQueryParameterListBindingNavigator)
        Me.Name = "EditSqlParameter"
        Me.Size = New System.Drawing.Size(917, 563)
        CType(Me.ZalleviaMESDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblSqlQueryParameterListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblSqlQueryParameterListBindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TblSqlQueryParameterListBindingNavigator.ResumeLayout(False)
        Me.TblSqlQueryParameterListBindingNavigator.PerformLayout()
        CType(Me.TblSqlQueryParameterListDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblSqlQueryParameterBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblSqlQueryParameterDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TblDataTypeBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ZalleviaMESDataSet As MES4.ZalleviaMESDataSet
    Friend WithEvents TblSqlQueryParameterListBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TblSqlQueryParameterListTableAdapter As MES4.ZalleviaMESDataSetTableAdapters.tblSqlQueryParameterListTableAdapter
    Friend WithEvents TableAdapterManager As MES4.ZalleviaMESDataSetTableAdapters.TableAdapterManager
    Friend WithEvents TblSqlQueryParameterListBindingNavigator As System.Windows.Forms.BindingNavigator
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
    Friend WithEvents TblSqlQueryParameterListBindingNavigatorSaveItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents TblSqlQueryParameterTableAdapter As MES4.ZalleviaMESDataSetTableAdapters.tblSqlQueryParameterTableAdapter
    Friend WithEvents TblSqlQueryParameterListDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TblSqlQueryParameterBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TblSqlQueryParameterDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents TblDataTypeBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TblDataTypeTableAdapter As MES4.ZalleviaMESDataSetTableAdapters.tblDataTypeTableAdapter
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Step7_Address As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
