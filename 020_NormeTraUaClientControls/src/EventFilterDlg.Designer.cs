using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using NormeTra.UaBase;
using NormeTra.UaClient;

namespace NormeTra.UaClient.Controls
{
    #region EventFilterDlg Class
    /// <summary>
    /// A dialog for modifying the parameters for a MonitoredEvent object.
    /// </summary>
    public partial class EventFilterDlg : System.Windows.Forms.Form, ISessionControl
    {
        #region Private Methods
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.BottomPN = new System.Windows.Forms.Panel();
            this.CancelBTN = new System.Windows.Forms.Button();
            this.OkBTN = new System.Windows.Forms.Button();
            this.ToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.MainPN = new System.Windows.Forms.SplitContainer();
            this.SelectClauseGB = new System.Windows.Forms.GroupBox();
            this.SelectClauseLV = new System.Windows.Forms.ListView();
            this.SelectMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.Select_AddMI = new System.Windows.Forms.ToolStripMenuItem();
            this.Select_EditMI = new System.Windows.Forms.ToolStripMenuItem();
            this.Select_DeleteMI = new System.Windows.Forms.ToolStripMenuItem();
            this.WhereClauseGB = new System.Windows.Forms.GroupBox();
            this.WhereClauseLV = new System.Windows.Forms.ListView();
            this.WhereMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.Add_EditMI = new System.Windows.Forms.ToolStripMenuItem();
            this.Where_EditMI = new System.Windows.Forms.ToolStripMenuItem();
            this.Where_DeleteMI = new System.Windows.Forms.ToolStripMenuItem();
            System.Windows.Forms.ColumnHeader columnHeader2 = new System.Windows.Forms.ColumnHeader();
            System.Windows.Forms.ColumnHeader columnHeader3 = new System.Windows.Forms.ColumnHeader();
            System.Windows.Forms.ColumnHeader columnHeader4 = new System.Windows.Forms.ColumnHeader();
            System.Windows.Forms.ColumnHeader columnHeader5 = new System.Windows.Forms.ColumnHeader();
            System.Windows.Forms.ColumnHeader columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.BottomPN.SuspendLayout();
            this.MainPN.Panel1.SuspendLayout();
            this.MainPN.Panel2.SuspendLayout();
            this.MainPN.SuspendLayout();
            this.SelectClauseGB.SuspendLayout();
            this.SelectMenu.SuspendLayout();
            this.WhereClauseGB.SuspendLayout();
            this.WhereMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // columnHeader2
            // 
            columnHeader2.Text = "";
            columnHeader2.Width = 11;
            // 
            // columnHeader3
            // 
            columnHeader3.Text = "Type";
            columnHeader3.Width = 80;
            // 
            // columnHeader4
            // 
            columnHeader4.Text = "Browse Path";
            columnHeader4.Width = 127;
            // 
            // columnHeader5
            // 
            columnHeader5.Text = "";
            columnHeader5.Width = 11;
            // 
            // columnHeader6
            // 
            columnHeader6.Text = "Element";
            columnHeader6.Width = 182;
            // 
            // BottomPN
            // 
            this.BottomPN.Controls.Add(this.CancelBTN);
            this.BottomPN.Controls.Add(this.OkBTN);
            this.BottomPN.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.BottomPN.Location = new System.Drawing.Point(0, 333);
            this.BottomPN.Name = "BottomPN";
            this.BottomPN.Size = new System.Drawing.Size(384, 29);
            this.BottomPN.TabIndex = 0;
            // 
            // CancelBTN
            // 
            this.CancelBTN.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelBTN.Location = new System.Drawing.Point(310, 3);
            this.CancelBTN.Name = "CancelBTN";
            this.CancelBTN.Size = new System.Drawing.Size(70, 23);
            this.CancelBTN.TabIndex = 3;
            this.CancelBTN.Text = "Cancel";
            this.ToolTip.SetToolTip(this.CancelBTN, "Close the dialog.");
            this.CancelBTN.UseVisualStyleBackColor = true;
            // 
            // OkBTN
            // 
            this.OkBTN.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.OkBTN.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.OkBTN.Location = new System.Drawing.Point(3, 3);
            this.OkBTN.Name = "OkBTN";
            this.OkBTN.Size = new System.Drawing.Size(70, 23);
            this.OkBTN.TabIndex = 0;
            this.OkBTN.Text = "OK";
            this.OkBTN.UseVisualStyleBackColor = true;
            // 
            // MainPN
            // 
            this.MainPN.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MainPN.Location = new System.Drawing.Point(0, 0);
            this.MainPN.Name = "MainPN";
            this.MainPN.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // MainPN.Panel1
            // 
            this.MainPN.Panel1.Controls.Add(this.SelectClauseGB);
            this.MainPN.Panel1.Padding = new System.Windows.Forms.Padding(0, 3, 0, 0);
            // 
            // MainPN.Panel2
            // 
            this.MainPN.Panel2.Controls.Add(this.WhereClauseGB);
            this.MainPN.Size = new System.Drawing.Size(384, 333);
            this.MainPN.SplitterDistance = 209;
            this.MainPN.TabIndex = 1;
            // 
            // SelectClauseGB
            // 
            this.SelectClauseGB.Controls.Add(this.SelectClauseLV);
            this.SelectClauseGB.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SelectClauseGB.Location = new System.Drawing.Point(0, 3);
            this.SelectClauseGB.Name = "SelectClauseGB";
            this.SelectClauseGB.Padding = new System.Windows.Forms.Padding(3, 4, 3, 3);
            this.SelectClauseGB.Size = new System.Drawing.Size(384, 206);
            this.SelectClauseGB.TabIndex = 22;
            this.SelectClauseGB.TabStop = false;
            this.SelectClauseGB.Text = "The Fields which are returned with each Event.";
            // 
            // SelectClauseLV
            // 
            this.SelectClauseLV.AllowDrop = true;
            this.SelectClauseLV.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            columnHeader2,
            columnHeader3,
            columnHeader4});
            this.SelectClauseLV.ContextMenuStrip = this.SelectMenu;
            this.SelectClauseLV.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SelectClauseLV.FullRowSelect = true;
            this.SelectClauseLV.Location = new System.Drawing.Point(3, 17);
            this.SelectClauseLV.Name = "SelectClauseLV";
            this.SelectClauseLV.Size = new System.Drawing.Size(378, 186);
            this.SelectClauseLV.TabIndex = 21;
            this.SelectClauseLV.UseCompatibleStateImageBehavior = false;
            this.SelectClauseLV.View = System.Windows.Forms.View.Details;
            this.SelectClauseLV.DoubleClick += new EventHandler(Select_EditMI_Click);
            this.SelectClauseLV.DragDrop += new System.Windows.Forms.DragEventHandler(this.EventFilterDlg_DragDrop);
            this.SelectClauseLV.DragEnter += new System.Windows.Forms.DragEventHandler(this.EventFilterDlg_DragEnter);
            // 
            // SelectMenu
            // 
            this.SelectMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Select_AddMI,
            this.Select_EditMI,
            this.Select_DeleteMI});
            this.SelectMenu.Name = "SelectMenu";
            this.SelectMenu.Size = new System.Drawing.Size(108, 70);
            // 
            // Select_AddMI
            // 
            this.Select_AddMI.Name = "Select_AddMI";
            this.Select_AddMI.Size = new System.Drawing.Size(107, 22);
            this.Select_AddMI.Text = "Add...";
            this.Select_AddMI.Click += new System.EventHandler(this.Select_AddMI_Click);
            // 
            // Select_EditMI
            // 
            this.Select_EditMI.Name = "Select_EditMI";
            this.Select_EditMI.Size = new System.Drawing.Size(107, 22);
            this.Select_EditMI.Text = "Edit...";
            this.Select_EditMI.Click += new System.EventHandler(this.Select_EditMI_Click);
            // 
            // Select_DeleteMI
            // 
            this.Select_DeleteMI.Name = "Select_DeleteMI";
            this.Select_DeleteMI.Size = new System.Drawing.Size(107, 22);
            this.Select_DeleteMI.Text = "Delete";
            this.Select_DeleteMI.Click += new System.EventHandler(this.Select_DeleteMI_Click);
            // 
            // WhereClauseGB
            // 
            this.WhereClauseGB.Controls.Add(this.WhereClauseLV);
            this.WhereClauseGB.Dock = System.Windows.Forms.DockStyle.Fill;
            this.WhereClauseGB.Location = new System.Drawing.Point(0, 0);
            this.WhereClauseGB.Name = "WhereClauseGB";
            this.WhereClauseGB.Padding = new System.Windows.Forms.Padding(3, 4, 3, 3);
            this.WhereClauseGB.Size = new System.Drawing.Size(384, 120);
            this.WhereClauseGB.TabIndex = 23;
            this.WhereClauseGB.TabStop = false;
            this.WhereClauseGB.Text = "The Criteria used to select which Events are returned.";
            // 
            // WhereClauseLV
            // 
            this.WhereClauseLV.AllowDrop = true;
            this.WhereClauseLV.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            columnHeader5,
            columnHeader6});
            this.WhereClauseLV.ContextMenuStrip = this.WhereMenu;
            this.WhereClauseLV.Dock = System.Windows.Forms.DockStyle.Fill;
            this.WhereClauseLV.FullRowSelect = true;
            this.WhereClauseLV.Location = new System.Drawing.Point(3, 17);
            this.WhereClauseLV.Name = "WhereClauseLV";
            this.WhereClauseLV.Size = new System.Drawing.Size(378, 100);
            this.WhereClauseLV.TabIndex = 22;
            this.WhereClauseLV.UseCompatibleStateImageBehavior = false;
            this.WhereClauseLV.View = System.Windows.Forms.View.Details;
            this.WhereClauseLV.DoubleClick += new EventHandler(Where_EditMI_Click);
            this.WhereClauseLV.DragDrop += new System.Windows.Forms.DragEventHandler(this.EventFilterDlg_DragDrop);
            this.WhereClauseLV.DragEnter += new System.Windows.Forms.DragEventHandler(this.EventFilterDlg_DragEnter);
            // 
            // WhereMenu
            // 
            this.WhereMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Add_EditMI,
            this.Where_EditMI,
            this.Where_DeleteMI});
            this.WhereMenu.Name = "WhereMenu";
            this.WhereMenu.Size = new System.Drawing.Size(108, 70);
            // 
            // Add_EditMI
            // 
            this.Add_EditMI.Name = "Add_EditMI";
            this.Add_EditMI.Size = new System.Drawing.Size(107, 22);
            this.Add_EditMI.Text = "Add...";
            this.Add_EditMI.Click += new System.EventHandler(this.Add_EditMI_Click);
            // 
            // Where_EditMI
            // 
            this.Where_EditMI.Name = "Where_EditMI";
            this.Where_EditMI.Size = new System.Drawing.Size(107, 22);
            this.Where_EditMI.Text = "Edit...";
            this.Where_EditMI.Click += new System.EventHandler(this.Where_EditMI_Click);
            // 
            // Where_DeleteMI
            // 
            this.Where_DeleteMI.Name = "Where_DeleteMI";
            this.Where_DeleteMI.Size = new System.Drawing.Size(107, 22);
            this.Where_DeleteMI.Text = "Delete";
            this.Where_DeleteMI.Click += new System.EventHandler(this.Where_DeleteMI_Click);
            // 
            // EventFilterDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(384, 362);
            this.Controls.Add(this.MainPN);
            this.Controls.Add(this.BottomPN);
            this.Name = "EventFilterDlg";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Event Filter";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.EventFilterDlg_FormClosing);
            this.BottomPN.ResumeLayout(false);
            this.MainPN.Panel1.ResumeLayout(false);
            this.MainPN.Panel2.ResumeLayout(false);
            this.MainPN.ResumeLayout(false);
            this.SelectClauseGB.ResumeLayout(false);
            this.SelectMenu.ResumeLayout(false);
            this.WhereClauseGB.ResumeLayout(false);
            this.WhereMenu.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        private System.Windows.Forms.Panel BottomPN;
        private System.Windows.Forms.Button CancelBTN;
        private System.Windows.Forms.Button OkBTN;
        private System.Windows.Forms.ToolTip ToolTip;
        private System.Windows.Forms.SplitContainer MainPN;
        private System.Windows.Forms.ListView SelectClauseLV;
        private System.Windows.Forms.ListView WhereClauseLV;
        private System.Windows.Forms.ContextMenuStrip SelectMenu;
        private System.Windows.Forms.ToolStripMenuItem Select_AddMI;
        private System.Windows.Forms.ToolStripMenuItem Select_EditMI;
        private System.Windows.Forms.ToolStripMenuItem Select_DeleteMI;
        private System.Windows.Forms.ContextMenuStrip WhereMenu;
        private System.Windows.Forms.ToolStripMenuItem Where_EditMI;
        private System.Windows.Forms.ToolStripMenuItem Where_DeleteMI;
        private System.Windows.Forms.ToolStripMenuItem Add_EditMI;
        private System.Windows.Forms.GroupBox SelectClauseGB;
        private System.Windows.Forms.GroupBox WhereClauseGB;
        #endregion
    }
    #endregion
}
