using System;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;
using NormeTra.UaBase;
using NormeTra.UaClient;
using galteTo.Common;
using galteTo.Properties;

namespace galteTo
{
	partial class MainForm
	{
		/// <summary>
		/// Designer 변수입니다.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// 사용 중인 모든 리소스를 정리합니다.
		/// </summary>
		/// <param name="disposing">관리되는 리소스를 삭제해야 하면 true이고, 그렇지 않으면 false입니다.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Designer에서 생성한 코드

        /// <summary>
        /// Designer 지원에 필요한 메서드입니다. 이 메서드의 내용을
        /// 코드 편집기로 수정하지 마십시오.
        /// </summary>
        private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.browseControl = new galteTo.BrowseControl();
            this.attributeListControl = new galteTo.AttributeListControl();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.monitoredItemsControl = new galteTo.MonitoredItemsControl();
            this.panel1 = new System.Windows.Forms.Panel();
            this.NodeLBL = new System.Windows.Forms.Label();
            this.NodeTB = new System.Windows.Forms.TextBox();
            this.UrlCB = new System.Windows.Forms.ComboBox();
            this.EndpointsLBL = new System.Windows.Forms.Label();
            this.ConnectDisconnectBTN = new System.Windows.Forms.Button();
            this.MenubarMS = new System.Windows.Forms.MenuStrip();
            this.serverToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.connectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.disconnectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.subscriptionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.publishingIntervalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.publishingEnabledToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.utlityToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.importToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.exportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.StatusLabelSTS = new System.Windows.Forms.StatusStrip();
            this.toolStripStatusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.ToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.TrayMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.closeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.notifyIcon1 = new System.Windows.Forms.NotifyIcon(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).BeginInit();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.MenubarMS.SuspendLayout();
            this.StatusLabelSTS.SuspendLayout();
            this.TrayMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            resources.ApplyResources(this.splitContainer1.Panel1, "splitContainer1.Panel1");
            this.splitContainer1.Panel1.Controls.Add(this.browseControl);
            this.ToolTip.SetToolTip(this.splitContainer1.Panel1, resources.GetString("splitContainer1.Panel1.ToolTip"));
            // 
            // splitContainer1.Panel2
            // 
            resources.ApplyResources(this.splitContainer1.Panel2, "splitContainer1.Panel2");
            this.splitContainer1.Panel2.Controls.Add(this.attributeListControl);
            this.ToolTip.SetToolTip(this.splitContainer1.Panel2, resources.GetString("splitContainer1.Panel2.ToolTip"));
            this.ToolTip.SetToolTip(this.splitContainer1, resources.GetString("splitContainer1.ToolTip"));
            // 
            // browseControl
            // 
            resources.ApplyResources(this.browseControl, "browseControl");
            this.browseControl.Name = "browseControl";
            this.browseControl.RebrowseOnNodeExpande = false;
            this.browseControl.Session = null;
            this.ToolTip.SetToolTip(this.browseControl, resources.GetString("browseControl.ToolTip"));
            // 
            // attributeListControl
            // 
            resources.ApplyResources(this.attributeListControl, "attributeListControl");
            this.attributeListControl.Name = "attributeListControl";
            this.attributeListControl.Session = null;
            this.ToolTip.SetToolTip(this.attributeListControl, resources.GetString("attributeListControl.ToolTip"));
            // 
            // splitContainer2
            // 
            resources.ApplyResources(this.splitContainer2, "splitContainer2");
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            resources.ApplyResources(this.splitContainer2.Panel1, "splitContainer2.Panel1");
            this.splitContainer2.Panel1.Controls.Add(this.splitContainer1);
            this.ToolTip.SetToolTip(this.splitContainer2.Panel1, resources.GetString("splitContainer2.Panel1.ToolTip"));
            // 
            // splitContainer2.Panel2
            // 
            resources.ApplyResources(this.splitContainer2.Panel2, "splitContainer2.Panel2");
            this.splitContainer2.Panel2.Controls.Add(this.monitoredItemsControl);
            this.ToolTip.SetToolTip(this.splitContainer2.Panel2, resources.GetString("splitContainer2.Panel2.ToolTip"));
            this.ToolTip.SetToolTip(this.splitContainer2, resources.GetString("splitContainer2.ToolTip"));
            // 
            // monitoredItemsControl
            // 
            resources.ApplyResources(this.monitoredItemsControl, "monitoredItemsControl");
            this.monitoredItemsControl.cOutPutLog = null;
            this.monitoredItemsControl.DDESvr = null;
            this.monitoredItemsControl.Name = "monitoredItemsControl";
            this.monitoredItemsControl.PublishingEnabled = true;
            this.monitoredItemsControl.PublishingInterval = 500D;
            this.monitoredItemsControl.Session = null;
            this.ToolTip.SetToolTip(this.monitoredItemsControl, resources.GetString("monitoredItemsControl.ToolTip"));
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.NodeLBL);
            this.panel1.Controls.Add(this.NodeTB);
            this.panel1.Controls.Add(this.UrlCB);
            this.panel1.Controls.Add(this.EndpointsLBL);
            this.panel1.Controls.Add(this.ConnectDisconnectBTN);
            this.panel1.Name = "panel1";
            this.ToolTip.SetToolTip(this.panel1, resources.GetString("panel1.ToolTip"));
            // 
            // NodeLBL
            // 
            resources.ApplyResources(this.NodeLBL, "NodeLBL");
            this.NodeLBL.Name = "NodeLBL";
            this.ToolTip.SetToolTip(this.NodeLBL, resources.GetString("NodeLBL.ToolTip"));
            // 
            // NodeTB
            // 
            resources.ApplyResources(this.NodeTB, "NodeTB");
            this.NodeTB.Name = "NodeTB";
            this.ToolTip.SetToolTip(this.NodeTB, resources.GetString("NodeTB.ToolTip"));
            // 
            // UrlCB
            // 
            resources.ApplyResources(this.UrlCB, "UrlCB");
            this.UrlCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.UrlCB.FormattingEnabled = true;
            this.UrlCB.Name = "UrlCB";
            this.ToolTip.SetToolTip(this.UrlCB, resources.GetString("UrlCB.ToolTip"));
            this.UrlCB.DropDown += new System.EventHandler(this.UrlCB_DropDown);
            // 
            // EndpointsLBL
            // 
            resources.ApplyResources(this.EndpointsLBL, "EndpointsLBL");
            this.EndpointsLBL.Name = "EndpointsLBL";
            this.ToolTip.SetToolTip(this.EndpointsLBL, resources.GetString("EndpointsLBL.ToolTip"));
            // 
            // ConnectDisconnectBTN
            // 
            resources.ApplyResources(this.ConnectDisconnectBTN, "ConnectDisconnectBTN");
            this.ConnectDisconnectBTN.Name = "ConnectDisconnectBTN";
            this.ToolTip.SetToolTip(this.ConnectDisconnectBTN, resources.GetString("ConnectDisconnectBTN.ToolTip"));
            this.ConnectDisconnectBTN.UseVisualStyleBackColor = true;
            this.ConnectDisconnectBTN.Click += new System.EventHandler(this.connectDisconnectTriggered);
            // 
            // MenubarMS
            // 
            resources.ApplyResources(this.MenubarMS, "MenubarMS");
            this.MenubarMS.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.serverToolStripMenuItem,
            this.subscriptionToolStripMenuItem,
            this.utlityToolStripMenuItem});
            this.MenubarMS.Name = "MenubarMS";
            this.ToolTip.SetToolTip(this.MenubarMS, resources.GetString("MenubarMS.ToolTip"));
            // 
            // serverToolStripMenuItem
            // 
            resources.ApplyResources(this.serverToolStripMenuItem, "serverToolStripMenuItem");
            this.serverToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.connectToolStripMenuItem,
            this.disconnectToolStripMenuItem});
            this.serverToolStripMenuItem.Name = "serverToolStripMenuItem";
            // 
            // connectToolStripMenuItem
            // 
            resources.ApplyResources(this.connectToolStripMenuItem, "connectToolStripMenuItem");
            this.connectToolStripMenuItem.Name = "connectToolStripMenuItem";
            this.connectToolStripMenuItem.Click += new System.EventHandler(this.connectDisconnectTriggered);
            // 
            // disconnectToolStripMenuItem
            // 
            resources.ApplyResources(this.disconnectToolStripMenuItem, "disconnectToolStripMenuItem");
            this.disconnectToolStripMenuItem.Name = "disconnectToolStripMenuItem";
            this.disconnectToolStripMenuItem.Click += new System.EventHandler(this.connectDisconnectTriggered);
            // 
            // subscriptionToolStripMenuItem
            // 
            resources.ApplyResources(this.subscriptionToolStripMenuItem, "subscriptionToolStripMenuItem");
            this.subscriptionToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.publishingIntervalToolStripMenuItem,
            this.publishingEnabledToolStripMenuItem});
            this.subscriptionToolStripMenuItem.Name = "subscriptionToolStripMenuItem";
            // 
            // publishingIntervalToolStripMenuItem
            // 
            resources.ApplyResources(this.publishingIntervalToolStripMenuItem, "publishingIntervalToolStripMenuItem");
            this.publishingIntervalToolStripMenuItem.Name = "publishingIntervalToolStripMenuItem";
            this.publishingIntervalToolStripMenuItem.Click += new System.EventHandler(this.PublishingInterval_Click);
            // 
            // publishingEnabledToolStripMenuItem
            // 
            resources.ApplyResources(this.publishingEnabledToolStripMenuItem, "publishingEnabledToolStripMenuItem");
            this.publishingEnabledToolStripMenuItem.Checked = true;
            this.publishingEnabledToolStripMenuItem.CheckOnClick = true;
            this.publishingEnabledToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.publishingEnabledToolStripMenuItem.Name = "publishingEnabledToolStripMenuItem";
            this.publishingEnabledToolStripMenuItem.Click += new System.EventHandler(this.publishingEnabled_Click);
            // 
            // utlityToolStripMenuItem
            // 
            resources.ApplyResources(this.utlityToolStripMenuItem, "utlityToolStripMenuItem");
            this.utlityToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.importToolStripMenuItem,
            this.exportToolStripMenuItem});
            this.utlityToolStripMenuItem.Name = "utlityToolStripMenuItem";
            // 
            // importToolStripMenuItem
            // 
            resources.ApplyResources(this.importToolStripMenuItem, "importToolStripMenuItem");
            this.importToolStripMenuItem.Name = "importToolStripMenuItem";
            this.importToolStripMenuItem.Click += new System.EventHandler(this.UtlityImport_OnClick);
            // 
            // exportToolStripMenuItem
            // 
            resources.ApplyResources(this.exportToolStripMenuItem, "exportToolStripMenuItem");
            this.exportToolStripMenuItem.Name = "exportToolStripMenuItem";
            this.exportToolStripMenuItem.Click += new System.EventHandler(this.UtilityExport_OnClick);
            // 
            // StatusLabelSTS
            // 
            resources.ApplyResources(this.StatusLabelSTS, "StatusLabelSTS");
            this.StatusLabelSTS.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabel});
            this.StatusLabelSTS.Name = "StatusLabelSTS";
            this.StatusLabelSTS.ShowItemToolTips = true;
            this.ToolTip.SetToolTip(this.StatusLabelSTS, resources.GetString("StatusLabelSTS.ToolTip"));
            // 
            // toolStripStatusLabel
            // 
            resources.ApplyResources(this.toolStripStatusLabel, "toolStripStatusLabel");
            this.toolStripStatusLabel.Name = "toolStripStatusLabel";
            this.toolStripStatusLabel.Spring = true;
            // 
            // TrayMenu
            // 
            resources.ApplyResources(this.TrayMenu, "TrayMenu");
            this.TrayMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.closeToolStripMenuItem});
            this.TrayMenu.Name = "TrayMenu";
            this.ToolTip.SetToolTip(this.TrayMenu, resources.GetString("TrayMenu.ToolTip"));
            // 
            // closeToolStripMenuItem
            // 
            resources.ApplyResources(this.closeToolStripMenuItem, "closeToolStripMenuItem");
            this.closeToolStripMenuItem.Name = "closeToolStripMenuItem";
            this.closeToolStripMenuItem.Click += new System.EventHandler(this.Click_TryMenu_Close);
            // 
            // notifyIcon1
            // 
            resources.ApplyResources(this.notifyIcon1, "notifyIcon1");
            this.notifyIcon1.ContextMenuStrip = this.TrayMenu;
            // 
            // MainForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer2);
            this.Controls.Add(this.StatusLabelSTS);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.MenubarMS);
            this.MainMenuStrip = this.MenubarMS;
            this.Name = "MainForm";
            this.ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.Activated += new System.EventHandler(this.OnActivated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_Closing);
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.Shown += new System.EventHandler(this.OnShown);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).EndInit();
            this.splitContainer2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.MenubarMS.ResumeLayout(false);
            this.MenubarMS.PerformLayout();
            this.StatusLabelSTS.ResumeLayout(false);
            this.StatusLabelSTS.PerformLayout();
            this.TrayMenu.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
		#endregion

		
		#region Private Fields

		private SplitContainer splitContainer1;
		private BrowseControl browseControl;
		private AttributeListControl attributeListControl;
		private SplitContainer splitContainer2;
		private MonitoredItemsControl monitoredItemsControl;
		private Panel panel1;
		private Label NodeLBL;
		private TextBox NodeTB;
        private ComboBox UrlCB;
		private Label EndpointsLBL;
		private Button ConnectDisconnectBTN;

		private System.Windows.Forms.ToolTip ToolTip;
		private MenuStrip MenubarMS;
		private ToolStripMenuItem serverToolStripMenuItem;
		private ToolStripMenuItem connectToolStripMenuItem;
		private ToolStripMenuItem disconnectToolStripMenuItem;
		private ToolStripMenuItem subscriptionToolStripMenuItem;
		private ToolStripMenuItem publishingIntervalToolStripMenuItem;
		private ToolStripMenuItem publishingEnabledToolStripMenuItem;
        private ToolStripMenuItem utlityToolStripMenuItem;
        private ToolStripMenuItem importToolStripMenuItem;
        private ToolStripMenuItem exportToolStripMenuItem;


        private StatusStrip StatusLabelSTS;
        private ToolStripStatusLabel toolStripStatusLabel;
        private NotifyIcon notifyIcon1;
        private ContextMenuStrip TrayMenu;

        private event EventHandler setDataEvent;

        private ToolStripMenuItem closeToolStripMenuItem;
        #endregion


    }
}
