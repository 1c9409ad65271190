namespace galteTo
{
    partial class MonitoredItemsControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonitoredItemsControl));
            this.MonitoredItemsLV = new System.Windows.Forms.ListView();
            this.DdeIdCH = new System.Windows.Forms.ColumnHeader();
            this.ValueCH = new System.Windows.Forms.ColumnHeader();
            this.TimestampCH = new System.Windows.Forms.ColumnHeader();
            this.LastOperationStatusCH = new System.Windows.Forms.ColumnHeader();
            this.MonitoringMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem_RemoveItems = new System.Windows.Forms.ToolStripMenuItem();
            this.MonitoringMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // MonitoredItemsLV
            // 
            resources.ApplyResources(this.MonitoredItemsLV, "MonitoredItemsLV");
            this.MonitoredItemsLV.AllowDrop = true;
            this.MonitoredItemsLV.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.DdeIdCH,
            this.ValueCH,
            this.TimestampCH,
            this.LastOperationStatusCH});
            this.MonitoredItemsLV.ContextMenuStrip = this.MonitoringMenu;
            this.MonitoredItemsLV.Name = "MonitoredItemsLV";
            this.MonitoredItemsLV.UseCompatibleStateImageBehavior = false;
            this.MonitoredItemsLV.View = System.Windows.Forms.View.Details;
            this.MonitoredItemsLV.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.MonitoredItems_ItemDrag);
            this.MonitoredItemsLV.DragDrop += new System.Windows.Forms.DragEventHandler(this.MonitoredItems_DragDrop);
            this.MonitoredItemsLV.DragOver += new System.Windows.Forms.DragEventHandler(this.MonitoredItems_DragOver);
            // 
            // DdeIdCH
            // 
            resources.ApplyResources(this.DdeIdCH, "DdeIdCH");
            // 
            // ValueCH
            // 
            resources.ApplyResources(this.ValueCH, "ValueCH");
            // 
            // TimestampCH
            // 
            resources.ApplyResources(this.TimestampCH, "TimestampCH");
            // 
            // LastOperationStatusCH
            // 
            resources.ApplyResources(this.LastOperationStatusCH, "LastOperationStatusCH");
            // 
            // MonitoringMenu
            // 
            resources.ApplyResources(this.MonitoringMenu, "MonitoringMenu");
            this.MonitoringMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem_RemoveItems});
            this.MonitoringMenu.Name = "MonitoringMenu";
            // 
            // toolStripMenuItem_RemoveItems
            // 
            resources.ApplyResources(this.toolStripMenuItem_RemoveItems, "toolStripMenuItem_RemoveItems");
            this.toolStripMenuItem_RemoveItems.Name = "toolStripMenuItem_RemoveItems";
            this.toolStripMenuItem_RemoveItems.Click += new System.EventHandler(this.MonitoringMenu_RemoveItems_Click);
            // 
            // MonitoredItemsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.MonitoredItemsLV);
            this.Name = "MonitoredItemsControl";
            this.MonitoringMenu.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.ListView MonitoredItemsLV;
        private System.Windows.Forms.ContextMenuStrip MonitoringMenu;
        private System.Windows.Forms.ColumnHeader ValueCH;
        private System.Windows.Forms.ColumnHeader TimestampCH;
        private System.Windows.Forms.ColumnHeader LastOperationStatusCH;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem_RemoveItems;
        private System.Windows.Forms.ColumnHeader DdeIdCH;
    }
}
