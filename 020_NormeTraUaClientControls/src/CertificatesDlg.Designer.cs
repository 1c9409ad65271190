using System;
using System.Collections.Generic;
using System.ComponentModel;

using NormeTra.UaBase;

namespace NormeTra.UaClient.Controls
{
    partial class CertificatesDlg
    {
        /// <summary>
        /// Cleans up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Initializes the component just created by the designer.
        /// </summary>
        private void InitializeComponent()
        {
            this.MainPN = new System.Windows.Forms.Panel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.TopPN = new System.Windows.Forms.TableLayoutPanel();
            this.StorePathBTN = new System.Windows.Forms.Button();
            this.StorePathLB = new System.Windows.Forms.Label();
            this.StoreTypeLB = new System.Windows.Forms.Label();
            this.StoreTypeCB = new System.Windows.Forms.ComboBox();
            this.StorePathTB = new System.Windows.Forms.TextBox();
            this.BottomPN = new System.Windows.Forms.Panel();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.OkButton = new System.Windows.Forms.Button();
            this.RemoveTrustBTN = new System.Windows.Forms.Button();
            this.CancelBTN = new System.Windows.Forms.Button();
            this.CertificatesCTRL = new NormeTra.UaClient.Controls.CertificatesCtrl();
            this.MainPN.SuspendLayout();
            this.TopPN.SuspendLayout();
            this.BottomPN.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // MainPN
            // 
            this.MainPN.Controls.Add(this.CertificatesCTRL);
            this.MainPN.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MainPN.Location = new System.Drawing.Point(0, 56);
            this.MainPN.Name = "MainPN";
            this.MainPN.Size = new System.Drawing.Size(584, 276);
            this.MainPN.TabIndex = 1;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Location = new System.Drawing.Point(21,18);
            this.flowLayoutPanel1.Margin = new System.Windows.Forms.Padding(0, 0, 0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(431, 81);
            this.flowLayoutPanel1.TabIndex = 4;
            // 
            // TopPN
            // 
            this.TopPN.ColumnCount = 3;
            this.TopPN.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.TopPN.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.TopPN.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.TopPN.Controls.Add(this.StorePathBTN, 2, 1);
            this.TopPN.Controls.Add(this.StorePathLB, 0, 1);
            this.TopPN.Controls.Add(this.StoreTypeLB, 0, 0);
            this.TopPN.Controls.Add(this.StoreTypeCB, 1, 0);
            this.TopPN.Controls.Add(this.StorePathTB, 1, 1);
            this.TopPN.Dock = System.Windows.Forms.DockStyle.Top;
            this.TopPN.Location = new System.Drawing.Point(0, 0);
            this.TopPN.Name = "TopPN";
            this.TopPN.RowCount = 3;
            this.TopPN.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.TopPN.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.TopPN.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.TopPN.Size = new System.Drawing.Size(584, 56);
            this.TopPN.TabIndex = 0;
            // 
            // StorePathBTN
            // 
            this.StorePathBTN.Location = new System.Drawing.Point(559, 28);
            this.StorePathBTN.Margin = new System.Windows.Forms.Padding(1, 2, 1, 0);
            this.StorePathBTN.Name = "StorePathBTN";
            this.StorePathBTN.Size = new System.Drawing.Size(24, 24);
            this.StorePathBTN.TabIndex = 4;
            this.StorePathBTN.Text = "...";
            this.StorePathBTN.UseVisualStyleBackColor = true;
            this.StorePathBTN.Click += new System.EventHandler(this.StorePathBTN_Click);
            // 
            // StorePathLB
            // 
            this.StorePathLB.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.StorePathLB.AutoSize = true;
            this.StorePathLB.Location = new System.Drawing.Point(3, 26);
            this.StorePathLB.Name = "StorePathLB";
            this.StorePathLB.Size = new System.Drawing.Size(57, 26);
            this.StorePathLB.TabIndex = 2;
            this.StorePathLB.Text = "Store Path";
            this.StorePathLB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // StoreTypeLB
            // 
            this.StoreTypeLB.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.StoreTypeLB.AutoSize = true;
            this.StoreTypeLB.Location = new System.Drawing.Point(3, 0);
            this.StoreTypeLB.Name = "StoreTypeLB";
            this.StoreTypeLB.Size = new System.Drawing.Size(59, 26);
            this.StoreTypeLB.TabIndex = 0;
            this.StoreTypeLB.Text = "Store Type";
            this.StoreTypeLB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // StoreTypeCB
            // 
            this.StoreTypeCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.StoreTypeCB.FormattingEnabled = true;
            this.StoreTypeCB.Location = new System.Drawing.Point(68, 3);
            this.StoreTypeCB.Margin = new System.Windows.Forms.Padding(3, 3, 1, 2);
            this.StoreTypeCB.Name = "StoreTypeCB";
            this.StoreTypeCB.Size = new System.Drawing.Size(152, 21);
            this.StoreTypeCB.TabIndex = 1;
            this.StoreTypeCB.SelectedIndexChanged += new System.EventHandler(this.StoreTypeCB_SelectedIndexChanged);
            // 
            // StorePathTB
            // 
            this.StorePathTB.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.StorePathTB.Location = new System.Drawing.Point(68, 29);
            this.StorePathTB.Name = "StorePathTB";
            this.StorePathTB.ReadOnly = true;
            this.StorePathTB.Size = new System.Drawing.Size(487, 20);
            this.StorePathTB.TabIndex = 3;
            // 
            // BottomPN
            // 
            this.BottomPN.Controls.Add(this.flowLayoutPanel2);
            this.BottomPN.Controls.Add(this.CancelBTN);
            this.BottomPN.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.BottomPN.Location = new System.Drawing.Point(0, 332);
            this.BottomPN.Name = "BottomPN";
            this.BottomPN.Size = new System.Drawing.Size(584, 30);
            this.BottomPN.TabIndex = 2;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.Controls.Add(this.OkButton);
            this.flowLayoutPanel2.Controls.Add(this.RemoveTrustBTN);
            this.flowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Left;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(436, 30);
            this.flowLayoutPanel2.TabIndex = 4;
            // 
            // OkButton
            // 
            this.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.OkButton.Location = new System.Drawing.Point(3, 3);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(75, 25);
            this.OkButton.TabIndex = 3;
            this.OkButton.Text = "OK";
            this.OkButton.UseVisualStyleBackColor = true;
            // 
            // RemoveTrustBTN
            // 
            this.RemoveTrustBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.RemoveTrustBTN.Enabled = false;
            this.RemoveTrustBTN.Location = new System.Drawing.Point(84, 3);
            this.RemoveTrustBTN.Name = "RemoveTrustBTN";
            this.RemoveTrustBTN.Size = new System.Drawing.Size(75, 25);
            this.RemoveTrustBTN.TabIndex = 2;
            this.RemoveTrustBTN.Text = "Delete";
            this.RemoveTrustBTN.UseVisualStyleBackColor = true;
            // 
            // CancelBTN
            // 
            this.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelBTN.Location = new System.Drawing.Point(506, 3);
            this.CancelBTN.Name = "CancelBTN";
            this.CancelBTN.Size = new System.Drawing.Size(75, 25);
            this.CancelBTN.TabIndex = 0;
            this.CancelBTN.Text = "Done";
            this.CancelBTN.UseVisualStyleBackColor = true;
            // 
            // CertificatesCTRL
            // 
            this.CertificatesCTRL.Dock = System.Windows.Forms.DockStyle.Fill;
            this.CertificatesCTRL.Location = new System.Drawing.Point(0, 0);
            this.CertificatesCTRL.Name = "CertificatesCTRL";
            this.CertificatesCTRL.Size = new System.Drawing.Size(584, 276);
            this.CertificatesCTRL.TabIndex = 1;
            this.CertificatesCTRL.AfterSelect += new System.EventHandler(this.CertificatesCTRL_AfterSelect);
            // 
            // CertificatesDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(584, 362);
            this.Controls.Add(this.MainPN);
            this.Controls.Add(this.BottomPN);
            this.Controls.Add(this.TopPN);
            this.Name = "CertificatesDlg";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "View Trust List";
            this.MainPN.ResumeLayout(false);
            this.TopPN.ResumeLayout(false);
            this.TopPN.PerformLayout();
            this.BottomPN.ResumeLayout(false);
            this.flowLayoutPanel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel MainPN;
        private NormeTra.UaClient.Controls.CertificatesCtrl CertificatesCTRL;
        private System.Windows.Forms.TableLayoutPanel TopPN;
        private System.Windows.Forms.Label StorePathLB;
        private System.Windows.Forms.Label StoreTypeLB;
        private System.Windows.Forms.Button StorePathBTN;
        private System.Windows.Forms.ComboBox StoreTypeCB;
        private System.Windows.Forms.TextBox StorePathTB;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Panel BottomPN;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        private System.Windows.Forms.Button OkButton;
        private System.Windows.Forms.Button RemoveTrustBTN;
        private System.Windows.Forms.Button CancelBTN;

        #region Private Fields
        Dictionary<string, string> m_stores;
        ICertificate m_certificate;
        #endregion
    }
}
