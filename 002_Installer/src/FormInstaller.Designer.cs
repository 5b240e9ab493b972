using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;

namespace Installer
{
    partial class FormInstaller
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormInstaller));
            this.lblAgreementHeader = new System.Windows.Forms.Label();
            this.btnInstall = new System.Windows.Forms.Button();
            this.tabSteps = new System.Windows.Forms.TabControl();
            this.tabAgreement = new System.Windows.Forms.TabPage();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.chkLicenceAgreement = new System.Windows.Forms.CheckBox();
            this.lnkAgreemnt = new System.Windows.Forms.LinkLabel();
            this.tabComponent = new System.Windows.Forms.TabPage();
            this.chkComponentProcessAgent = new System.Windows.Forms.CheckBox();
            this.grpComponent = new System.Windows.Forms.GroupBox();
            this.chkComponentWebsite = new System.Windows.Forms.CheckBox();
            this.grpInstallationType = new System.Windows.Forms.GroupBox();
            this.rbUpgrade = new System.Windows.Forms.RadioButton();
            this.rbInstall = new System.Windows.Forms.RadioButton();
            this.chkComponentDatabase = new System.Windows.Forms.CheckBox();
            this.tabServerDetail = new System.Windows.Forms.TabPage();
            this.lblInstructionServerDetails = new System.Windows.Forms.Label();
            this.txtCollegeLiveUserPasswordConfirm = new System.Windows.Forms.TextBox();
            this.lblCollegeLiveUserPasswordConfirm = new System.Windows.Forms.Label();
            this.txtCollegeLiveUserPassword = new System.Windows.Forms.TextBox();
            this.lblCollegeLiveUserPassword = new System.Windows.Forms.Label();
            this.lblEnvironments = new System.Windows.Forms.Label();
            this.grdEnvironments = new System.Windows.Forms.DataGridView();
            this.Environment = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.grpServer = new System.Windows.Forms.GroupBox();
            this.chkServerWindowsAuthentication = new System.Windows.Forms.CheckBox();
            this.txtSQLServerUserPassword = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.txtSQLServerUserName = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.txtServerName = new System.Windows.Forms.TextBox();
            this.tabInstallationOption = new System.Windows.Forms.TabPage();
            this.lblInstructionInstallationOptions = new System.Windows.Forms.Label();
            this.txtLicenceFilePath = new System.Windows.Forms.TextBox();
            this.grpProcessAgent = new System.Windows.Forms.GroupBox();
            this.txtProcessAgentFilePath = new System.Windows.Forms.TextBox();
            this.label12 = new System.Windows.Forms.Label();
            this.lblLicenceFilePath = new System.Windows.Forms.Label();
            this.grpWebsite = new System.Windows.Forms.GroupBox();
            this.txtWebAppFilePath = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.chkWebAppWindowsAuthentication = new System.Windows.Forms.CheckBox();
            this.ddlWebsite = new System.Windows.Forms.ComboBox();
            this.lblWebsite = new System.Windows.Forms.Label();
            this.grpServerDatabase = new System.Windows.Forms.GroupBox();
            this.txtAdministratorPasswordConfirm = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.chkInstallDemoData = new System.Windows.Forms.CheckBox();
            this.txtAdministratorPassword = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.txtDatabaseFilePathLDF = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.txtDatabaseFilePathMDF = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.tabConfirm = new System.Windows.Forms.TabPage();
            this.label13 = new System.Windows.Forms.Label();
            this.tabInstall = new System.Windows.Forms.TabPage();
            this.lblInstallStep = new System.Windows.Forms.Label();
            this.progressBarInstall = new System.Windows.Forms.ProgressBar();
            this.tabFinish = new System.Windows.Forms.TabPage();
            this.lblFinishMessage = new System.Windows.Forms.Label();
            this.btnNext = new System.Windows.Forms.Button();
            this.btnPrevious = new System.Windows.Forms.Button();
            this.lnkAgreement = new System.Windows.Forms.LinkLabel();
            this.lnkComponent = new System.Windows.Forms.LinkLabel();
            this.lnkInstallationOption = new System.Windows.Forms.LinkLabel();
            this.lnkServerDetail = new System.Windows.Forms.LinkLabel();
            this.lnkConfirm = new System.Windows.Forms.LinkLabel();
            this.lnkInstall = new System.Windows.Forms.LinkLabel();
            this.lnkFinish = new System.Windows.Forms.LinkLabel();
            this.label1 = new System.Windows.Forms.Label();
            this.backgroundWorkerInstall = new System.ComponentModel.BackgroundWorker();
            this.bindingSource1 = new System.Windows.Forms.BindingSource(this.components);
            this.tabSteps.SuspendLayout();
            this.tabAgreement.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.tabComponent.SuspendLayout();
            this.grpComponent.SuspendLayout();
            this.grpInstallationType.SuspendLayout();
            this.tabServerDetail.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdEnvironments)).BeginInit();
            this.grpServer.SuspendLayout();
            this.tabInstallationOption.SuspendLayout();
            this.grpProcessAgent.SuspendLayout();
            this.grpWebsite.SuspendLayout();
            this.grpServerDatabase.SuspendLayout();
            this.tabConfirm.SuspendLayout();
            this.tabInstall.SuspendLayout();
            this.tabFinish.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource1)).BeginInit();
            this.SuspendLayout();
            // 
            // lblAgreementHeader
            // 
            this.lblAgreementHeader.Location = new System.Drawing.Point(6, 77);
            this.lblAgreementHeader.Name = "lblAgreementHeader";
            this.lblAgreementHeader.Size = new System.Drawing.Size(765, 28);
            this.lblAgreementHeader.TabIndex = 0;
            this.lblAgreementHeader.Text = "Welcome to the {0}.";
            this.lblAgreementHeader.Click += new System.EventHandler(this.lblAgreementHeader_Click);
            // 
            // btnInstall
            // 
            this.btnInstall.Location = new System.Drawing.Point(653, 677);
            this.btnInstall.Name = "btnInstall";
            this.btnInstall.Size = new System.Drawing.Size(94, 32);
            this.btnInstall.TabIndex = 1;
            this.btnInstall.Text = "Install";
            this.btnInstall.UseVisualStyleBackColor = true;
            this.btnInstall.Click += new System.EventHandler(this.btnInstall_Click);
            // 
            // tabSteps
            // 
            this.tabSteps.Controls.Add(this.tabAgreement);
            this.tabSteps.Controls.Add(this.tabComponent);
            this.tabSteps.Controls.Add(this.tabServerDetail);
            this.tabSteps.Controls.Add(this.tabInstallationOption);
            this.tabSteps.Controls.Add(this.tabConfirm);
            this.tabSteps.Controls.Add(this.tabInstall);
            this.tabSteps.Controls.Add(this.tabFinish);
            this.tabSteps.Location = new System.Drawing.Point(156, 12);
            this.tabSteps.Name = "tabSteps";
            this.tabSteps.SelectedIndex = 0;
            this.tabSteps.Size = new System.Drawing.Size(814, 651);
            this.tabSteps.TabIndex = 2;
            // 
            // tabAgreement
            // 
            this.tabAgreement.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tabAgreement.Controls.Add(this.pictureBox1);
            this.tabAgreement.Controls.Add(this.chkLicenceAgreement);
            this.tabAgreement.Controls.Add(this.lnkAgreemnt);
            this.tabAgreement.Controls.Add(this.lblAgreementHeader);
            this.tabAgreement.Location = new System.Drawing.Point(4, 25);
            this.tabAgreement.Name = "tabAgreement";
            this.tabAgreement.Padding = new System.Windows.Forms.Padding(3);
            this.tabAgreement.Size = new System.Drawing.Size(806, 622);
            this.tabAgreement.TabIndex = 0;
            this.tabAgreement.Text = "Agreement";
            this.tabAgreement.UseVisualStyleBackColor = true;
            // 
            // pictureBox1
            // 
            this.pictureBox1.BackColor = System.Drawing.Color.Transparent;
            this.pictureBox1.Image = global::Installer.Properties.Resources.OneGradeTransparent200;
            this.pictureBox1.Location = new System.Drawing.Point(9, 13);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(300, 51);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBox1.TabIndex = 2;
            this.pictureBox1.TabStop = false;
            // 
            // chkLicenceAgreement
            // 
            this.chkLicenceAgreement.CheckAlign = System.Drawing.ContentAlignment.TopLeft;
            this.chkLicenceAgreement.Location = new System.Drawing.Point(9, 108);
            this.chkLicenceAgreement.Name = "chkLicenceAgreement";
            this.chkLicenceAgreement.Size = new System.Drawing.Size(789, 78);
            this.chkLicenceAgreement.TabIndex = 1;
            this.chkLicenceAgreement.Text = resources.GetString("chkLicenceAgreement.Text");
            this.chkLicenceAgreement.TextAlign = System.Drawing.ContentAlignment.TopLeft;
            this.chkLicenceAgreement.UseVisualStyleBackColor = true;
            // 
            // lnkAgreemnt
            // 
            this.lnkAgreemnt.AutoSize = true;
            this.lnkAgreemnt.Location = new System.Drawing.Point(27, 190);
            this.lnkAgreemnt.Name = "lnkAgreemnt";
            this.lnkAgreemnt.TabIndex = 3;
            this.lnkAgreemnt.TabStop = true;
            this.lnkAgreemnt.Text = "Terms and Conditions";
            this.lnkAgreemnt.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkAgreemnt_LinkClicked);
            // 
            // tabComponent
            // 
            this.tabComponent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tabComponent.Controls.Add(this.chkComponentProcessAgent);
            this.tabComponent.Controls.Add(this.grpComponent);
            this.tabComponent.Controls.Add(this.grpInstallationType);
            this.tabComponent.Controls.Add(this.chkComponentDatabase);
            this.tabComponent.Location = new System.Drawing.Point(4, 25);
            this.tabComponent.Name = "tabComponent";
            this.tabComponent.Padding = new System.Windows.Forms.Padding(3);
            this.tabComponent.Size = new System.Drawing.Size(806, 622);
            this.tabComponent.TabIndex = 1;
            this.tabComponent.Text = "Components";
            this.tabComponent.UseVisualStyleBackColor = true;
            // 
            // chkComponentProcessAgent
            // 
            this.chkComponentProcessAgent.AutoSize = true;
            this.chkComponentProcessAgent.Location = new System.Drawing.Point(39, 373);
            this.chkComponentProcessAgent.Name = "chkComponentProcessAgent";
            this.chkComponentProcessAgent.Size = new System.Drawing.Size(122, 21);
            this.chkComponentProcessAgent.TabIndex = 2;
            this.chkComponentProcessAgent.Text = "Process Agent";
            this.chkComponentProcessAgent.UseVisualStyleBackColor = true;
            this.chkComponentProcessAgent.Visible = false;
            // 
            // grpComponent
            // 
            this.grpComponent.Controls.Add(this.chkComponentWebsite);
            this.grpComponent.Location = new System.Drawing.Point(20, 141);
            this.grpComponent.Name = "grpComponent";
            this.grpComponent.Size = new System.Drawing.Size(200, 69);
            this.grpComponent.TabIndex = 2;
            this.grpComponent.TabStop = false;
            this.grpComponent.Text = "Components";
            // 
            // chkComponentWebsite
            // 
            this.chkComponentWebsite.AutoSize = true;
            this.chkComponentWebsite.Checked = true;
            this.chkComponentWebsite.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkComponentWebsite.Location = new System.Drawing.Point(19, 32);
            this.chkComponentWebsite.Name = "chkComponentWebsite";
            this.chkComponentWebsite.Size = new System.Drawing.Size(81, 21);
            this.chkComponentWebsite.TabIndex = 1;
            this.chkComponentWebsite.Text = "Website";
            this.chkComponentWebsite.UseVisualStyleBackColor = true;
            // 
            // grpInstallationType
            // 
            this.grpInstallationType.Controls.Add(this.rbUpgrade);
            this.grpInstallationType.Controls.Add(this.rbInstall);
            this.grpInstallationType.Location = new System.Drawing.Point(20, 21);
            this.grpInstallationType.Name = "grpInstallationType";
            this.grpInstallationType.Size = new System.Drawing.Size(200, 100);
            this.grpInstallationType.TabIndex = 1;
            this.grpInstallationType.TabStop = false;
            this.grpInstallationType.Text = "Installation Type";
            // 
            // rbUpgrade
            // 
            this.rbUpgrade.AutoSize = true;
            this.rbUpgrade.Location = new System.Drawing.Point(19, 58);
            this.rbUpgrade.Name = "rbUpgrade";
            this.rbUpgrade.Size = new System.Drawing.Size(84, 21);
            this.rbUpgrade.TabIndex = 1;
            this.rbUpgrade.Text = "Upgrade";
            this.rbUpgrade.UseVisualStyleBackColor = true;
            // 
            // rbInstall
            // 
            this.rbInstall.AutoSize = true;
            this.rbInstall.Checked = true;
            this.rbInstall.Location = new System.Drawing.Point(19, 30);
            this.rbInstall.Name = "rbInstall";
            this.rbInstall.Size = new System.Drawing.Size(65, 21);
            this.rbInstall.TabIndex = 0;
            this.rbInstall.TabStop = true;
            this.rbInstall.Text = "Install";
            this.rbInstall.UseVisualStyleBackColor = true;
            // 
            // chkComponentDatabase
            // 
            this.chkComponentDatabase.AutoSize = true;
            this.chkComponentDatabase.Location = new System.Drawing.Point(39, 328);
            this.chkComponentDatabase.Name = "chkComponentDatabase";
            this.chkComponentDatabase.Size = new System.Drawing.Size(91, 21);
            this.chkComponentDatabase.TabIndex = 0;
            this.chkComponentDatabase.Text = "Database";
            this.chkComponentDatabase.UseVisualStyleBackColor = true;
            this.chkComponentDatabase.Visible = false;
            // 
            // tabServerDetail
            // 
            this.tabServerDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tabServerDetail.Controls.Add(this.lblInstructionServerDetails);
            this.tabServerDetail.Controls.Add(this.txtCollegeLiveUserPasswordConfirm);
            this.tabServerDetail.Controls.Add(this.lblCollegeLiveUserPasswordConfirm);
            this.tabServerDetail.Controls.Add(this.txtCollegeLiveUserPassword);
            this.tabServerDetail.Controls.Add(this.lblCollegeLiveUserPassword);
            this.tabServerDetail.Controls.Add(this.lblEnvironments);
            this.tabServerDetail.Controls.Add(this.grdEnvironments);
            this.tabServerDetail.Controls.Add(this.grpServer);
            this.tabServerDetail.Location = new System.Drawing.Point(4, 25);
            this.tabServerDetail.Name = "tabServerDetail";
            this.tabServerDetail.Padding = new System.Windows.Forms.Padding(3);
            this.tabServerDetail.Size = new System.Drawing.Size(806, 622);
            this.tabServerDetail.TabIndex = 2;
            this.tabServerDetail.Text = "Server Details";
            this.tabServerDetail.UseVisualStyleBackColor = true;
            // 
            // lblInstructionServerDetails
            // 
            this.lblInstructionServerDetails.Font = new System.Drawing.Font("Microsoft Sans Serif", 7.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInstructionServerDetails.Location = new System.Drawing.Point(15, 17);
            this.lblInstructionServerDetails.Name = "lblInstructionServerDetails";
            this.lblInstructionServerDetails.Size = new System.Drawing.Size(768, 60);
            this.lblInstructionServerDetails.TabIndex = 10;
            this.lblInstructionServerDetails.Text = resources.GetString("lblInstructionServerDetails.Text");
            // 
            // txtCollegeLiveUserPasswordConfirm
            // 
            this.txtCollegeLiveUserPasswordConfirm.Location = new System.Drawing.Point(268, 401);
            this.txtCollegeLiveUserPasswordConfirm.Name = "txtCollegeLiveUserPasswordConfirm";
            this.txtCollegeLiveUserPasswordConfirm.PasswordChar = '*';
            this.txtCollegeLiveUserPasswordConfirm.Size = new System.Drawing.Size(527, 22);
            this.txtCollegeLiveUserPasswordConfirm.TabIndex = 9;
            this.txtCollegeLiveUserPasswordConfirm.Visible = false;
            // 
            // lblCollegeLiveUserPasswordConfirm
            // 
            this.lblCollegeLiveUserPasswordConfirm.AutoSize = true;
            this.lblCollegeLiveUserPasswordConfirm.Location = new System.Drawing.Point(20, 406);
            this.lblCollegeLiveUserPasswordConfirm.Name = "lblCollegeLiveUserPasswordConfirm";
            this.lblCollegeLiveUserPasswordConfirm.Size = new System.Drawing.Size(232, 17);
            this.lblCollegeLiveUserPasswordConfirm.TabIndex = 8;
            this.lblCollegeLiveUserPasswordConfirm.Text = "CollegeLiveUser Confirm Password:";
            this.lblCollegeLiveUserPasswordConfirm.Visible = false;
            // 
            // txtCollegeLiveUserPassword
            // 
            this.txtCollegeLiveUserPassword.Location = new System.Drawing.Point(268, 366);
            this.txtCollegeLiveUserPassword.Name = "txtCollegeLiveUserPassword";
            this.txtCollegeLiveUserPassword.PasswordChar = '*';
            this.txtCollegeLiveUserPassword.Size = new System.Drawing.Size(527, 22);
            this.txtCollegeLiveUserPassword.TabIndex = 7;
            this.txtCollegeLiveUserPassword.Visible = false;
            // 
            // lblCollegeLiveUserPassword
            // 
            this.lblCollegeLiveUserPassword.AutoSize = true;
            this.lblCollegeLiveUserPassword.Location = new System.Drawing.Point(20, 371);
            this.lblCollegeLiveUserPassword.Name = "lblCollegeLiveUserPassword";
            this.lblCollegeLiveUserPassword.Size = new System.Drawing.Size(180, 17);
            this.lblCollegeLiveUserPassword.TabIndex = 6;
            this.lblCollegeLiveUserPassword.Text = "CollegeLiveUser Password:";
            this.lblCollegeLiveUserPassword.Visible = false;
            // 
            // lblEnvironments
            // 
            this.lblEnvironments.AutoSize = true;
            this.lblEnvironments.Location = new System.Drawing.Point(15, 86);
            this.lblEnvironments.Name = "lblEnvironments";
            this.lblEnvironments.Size = new System.Drawing.Size(94, 17);
            this.lblEnvironments.TabIndex = 2;
            this.lblEnvironments.Text = "Environments";
            // 
            // grdEnvironments
            // 
            this.grdEnvironments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grdEnvironments.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Environment});
            this.grdEnvironments.Location = new System.Drawing.Point(15, 110);
            this.grdEnvironments.Name = "grdEnvironments";
            this.grdEnvironments.RowTemplate.Height = 24;
            this.grdEnvironments.Size = new System.Drawing.Size(765, 115);
            this.grdEnvironments.TabIndex = 1;
            this.grdEnvironments.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.grdEnvironments_CellContentClick);
            // 
            // Environment
            // 
            this.Environment.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.Environment.HeaderText = "Environment";
            this.Environment.Name = "Environment";
            // 
            // grpServer
            // 
            this.grpServer.Controls.Add(this.chkServerWindowsAuthentication);
            this.grpServer.Controls.Add(this.txtSQLServerUserPassword);
            this.grpServer.Controls.Add(this.label4);
            this.grpServer.Controls.Add(this.txtSQLServerUserName);
            this.grpServer.Controls.Add(this.label3);
            this.grpServer.Controls.Add(this.label2);
            this.grpServer.Controls.Add(this.txtServerName);
            this.grpServer.Location = new System.Drawing.Point(15, 248);
            this.grpServer.Name = "grpServer";
            this.grpServer.Size = new System.Drawing.Size(765, 100);
            this.grpServer.TabIndex = 0;
            this.grpServer.TabStop = false;
            this.grpServer.Text = "SQL Server connection details to Web Application(s)";
            // 
            // chkServerWindowsAuthentication
            // 
            this.chkServerWindowsAuthentication.AutoSize = true;
            this.chkServerWindowsAuthentication.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkServerWindowsAuthentication.Location = new System.Drawing.Point(6, 66);
            this.chkServerWindowsAuthentication.Name = "chkServerWindowsAuthentication";
            this.chkServerWindowsAuthentication.Size = new System.Drawing.Size(184, 21);
            this.chkServerWindowsAuthentication.TabIndex = 6;
            this.chkServerWindowsAuthentication.Text = "Windows Authentication:";
            this.chkServerWindowsAuthentication.UseVisualStyleBackColor = true;
            // 
            // txtSQLServerUserPassword
            // 
            this.txtSQLServerUserPassword.Location = new System.Drawing.Point(582, 57);
            this.txtSQLServerUserPassword.Name = "txtSQLServerUserPassword";
            this.txtSQLServerUserPassword.PasswordChar = '*';
            this.txtSQLServerUserPassword.Size = new System.Drawing.Size(172, 22);
            this.txtSQLServerUserPassword.TabIndex = 5;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(480, 62);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(73, 17);
            this.label4.TabIndex = 4;
            this.label4.Text = "Password:";
            // 
            // txtSQLServerUserName
            // 
            this.txtSQLServerUserName.Location = new System.Drawing.Point(582, 25);
            this.txtSQLServerUserName.Name = "txtSQLServerUserName";
            this.txtSQLServerUserName.Size = new System.Drawing.Size(172, 22);
            this.txtSQLServerUserName.TabIndex = 3;
            this.txtSQLServerUserName.Text = "AppUserAccount";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(480, 30);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(83, 17);
            this.label3.TabIndex = 2;
            this.label3.Text = "User Name:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(7, 34);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(95, 17);
            this.label2.TabIndex = 1;
            this.label2.Text = "Server Name:";
            // 
            // txtServerName
            // 
            this.txtServerName.Location = new System.Drawing.Point(172, 34);
            this.txtServerName.Name = "txtServerName";
            this.txtServerName.Size = new System.Drawing.Size(172, 22);
            this.txtServerName.TabIndex = 0;
            // 
            // tabInstallationOption
            // 
            this.tabInstallationOption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tabInstallationOption.Controls.Add(this.lblInstructionInstallationOptions);
            this.tabInstallationOption.Controls.Add(this.txtLicenceFilePath);
            this.tabInstallationOption.Controls.Add(this.grpProcessAgent);
            this.tabInstallationOption.Controls.Add(this.lblLicenceFilePath);
            this.tabInstallationOption.Controls.Add(this.grpWebsite);
            this.tabInstallationOption.Controls.Add(this.grpServerDatabase);
            this.tabInstallationOption.Location = new System.Drawing.Point(4, 25);
            this.tabInstallationOption.Name = "tabInstallationOption";
            this.tabInstallationOption.Padding = new System.Windows.Forms.Padding(3);
            this.tabInstallationOption.Size = new System.Drawing.Size(806, 622);
            this.tabInstallationOption.TabIndex = 3;
            this.tabInstallationOption.Text = "Installation Options";
            this.tabInstallationOption.UseVisualStyleBackColor = true;
            // 
            // lblInstructionInstallationOptions
            // 
            this.lblInstructionInstallationOptions.Font = new System.Drawing.Font("Microsoft Sans Serif", 7.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInstructionInstallationOptions.Location = new System.Drawing.Point(18, 17);
            this.lblInstructionInstallationOptions.Name = "lblInstructionInstallationOptions";
            this.lblInstructionInstallationOptions.Size = new System.Drawing.Size(768, 60);
            this.lblInstructionInstallationOptions.TabIndex = 12;
            this.lblInstructionInstallationOptions.Text = resources.GetString("lblInstructionInstallationOptions.Text");
            // 
            // txtLicenceFilePath
            // 
            this.txtLicenceFilePath.Location = new System.Drawing.Point(303, 584);
            this.txtLicenceFilePath.Name = "txtLicenceFilePath";
            this.txtLicenceFilePath.Size = new System.Drawing.Size(497, 22);
            this.txtLicenceFilePath.TabIndex = 11;
            this.txtLicenceFilePath.Visible = false;
            this.txtLicenceFilePath.TextChanged += new System.EventHandler(this.txtLicenceFile_TextChanged);
            // 
            // grpProcessAgent
            // 
            this.grpProcessAgent.Controls.Add(this.txtProcessAgentFilePath);
            this.grpProcessAgent.Controls.Add(this.label12);
            this.grpProcessAgent.Location = new System.Drawing.Point(21, 446);
            this.grpProcessAgent.Name = "grpProcessAgent";
            this.grpProcessAgent.Size = new System.Drawing.Size(765, 100);
            this.grpProcessAgent.TabIndex = 2;
            this.grpProcessAgent.TabStop = false;
            this.grpProcessAgent.Text = "Process Agent";
            this.grpProcessAgent.Visible = false;
            // 
            // txtProcessAgentFilePath
            // 
            this.txtProcessAgentFilePath.Location = new System.Drawing.Point(251, 30);
            this.txtProcessAgentFilePath.Name = "txtProcessAgentFilePath";
            this.txtProcessAgentFilePath.Size = new System.Drawing.Size(497, 22);
            this.txtProcessAgentFilePath.TabIndex = 1;
            this.txtProcessAgentFilePath.Text = "C:\\Program Files\\CollegeLive\\ProcessAgent";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(19, 30);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(81, 17);
            this.label12.TabIndex = 0;
            this.label12.Text = "Install Path:";
            // 
            // lblLicenceFilePath
            // 
            this.lblLicenceFilePath.AutoSize = true;
            this.lblLicenceFilePath.Location = new System.Drawing.Point(18, 584);
            this.lblLicenceFilePath.Name = "lblLicenceFilePath";
            this.lblLicenceFilePath.Size = new System.Drawing.Size(120, 17);
            this.lblLicenceFilePath.TabIndex = 10;
            this.lblLicenceFilePath.Text = "Licence File Path:";
            this.lblLicenceFilePath.Visible = false;
            // 
            // grpWebsite
            // 
            this.grpWebsite.Controls.Add(this.txtWebAppFilePath);
            this.grpWebsite.Controls.Add(this.label11);
            this.grpWebsite.Controls.Add(this.chkWebAppWindowsAuthentication);
            this.grpWebsite.Controls.Add(this.ddlWebsite);
            this.grpWebsite.Controls.Add(this.lblWebsite);
            this.grpWebsite.Location = new System.Drawing.Point(21, 75);
            this.grpWebsite.Name = "grpWebsite";
            this.grpWebsite.Size = new System.Drawing.Size(765, 129);
            this.grpWebsite.TabIndex = 1;
            this.grpWebsite.TabStop = false;
            this.grpWebsite.Text = "Website";
            this.grpWebsite.Enter += new System.EventHandler(this.grpWebsite_Enter);
            // 
            // txtWebAppFilePath
            // 
            this.txtWebAppFilePath.Location = new System.Drawing.Point(107, 58);
            this.txtWebAppFilePath.Name = "txtWebAppFilePath";
            this.txtWebAppFilePath.Size = new System.Drawing.Size(641, 22);
            this.txtWebAppFilePath.TabIndex = 9;
            this.txtWebAppFilePath.Text = "C:\\ZalreRex\\OneGrade\\Website";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(19, 63);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(67, 17);
            this.label11.TabIndex = 8;
            this.label11.Text = "File Path:";
            // 
            // chkWebAppWindowsAuthentication
            // 
            this.chkWebAppWindowsAuthentication.AutoSize = true;
            this.chkWebAppWindowsAuthentication.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkWebAppWindowsAuthentication.Location = new System.Drawing.Point(18, 98);
            this.chkWebAppWindowsAuthentication.Name = "chkWebAppWindowsAuthentication";
            this.chkWebAppWindowsAuthentication.Size = new System.Drawing.Size(180, 21);
            this.chkWebAppWindowsAuthentication.TabIndex = 7;
            this.chkWebAppWindowsAuthentication.Text = "Windows Authentication";
            this.chkWebAppWindowsAuthentication.UseVisualStyleBackColor = true;
            // 
            // ddlWebsite
            // 
            this.ddlWebsite.FormattingEnabled = true;
            this.ddlWebsite.Location = new System.Drawing.Point(107, 23);
            this.ddlWebsite.Name = "ddlWebsite";
            this.ddlWebsite.Size = new System.Drawing.Size(244, 24);
            this.ddlWebsite.TabIndex = 1;
            // 
            // lblWebsite
            // 
            this.lblWebsite.AutoSize = true;
            this.lblWebsite.Location = new System.Drawing.Point(19, 30);
            this.lblWebsite.Name = "lblWebsite";
            this.lblWebsite.Size = new System.Drawing.Size(63, 17);
            this.lblWebsite.TabIndex = 0;
            this.lblWebsite.Text = "Website:";
            // 
            // grpServerDatabase
            // 
            this.grpServerDatabase.Controls.Add(this.txtAdministratorPasswordConfirm);
            this.grpServerDatabase.Controls.Add(this.label8);
            this.grpServerDatabase.Controls.Add(this.chkInstallDemoData);
            this.grpServerDatabase.Controls.Add(this.txtAdministratorPassword);
            this.grpServerDatabase.Controls.Add(this.label9);
            this.grpServerDatabase.Controls.Add(this.txtDatabaseFilePathLDF);
            this.grpServerDatabase.Controls.Add(this.label7);
            this.grpServerDatabase.Controls.Add(this.txtDatabaseFilePathMDF);
            this.grpServerDatabase.Controls.Add(this.label6);
            this.grpServerDatabase.Location = new System.Drawing.Point(21, 248);
            this.grpServerDatabase.Name = "grpServerDatabase";
            this.grpServerDatabase.Size = new System.Drawing.Size(765, 181);
            this.grpServerDatabase.TabIndex = 0;
            this.grpServerDatabase.TabStop = false;
            this.grpServerDatabase.Text = "Database";
            this.grpServerDatabase.Visible = false;
            // 
            // txtAdministratorPasswordConfirm
            // 
            this.txtAdministratorPasswordConfirm.Location = new System.Drawing.Point(251, 125);
            this.txtAdministratorPasswordConfirm.Name = "txtAdministratorPasswordConfirm";
            this.txtAdministratorPasswordConfirm.PasswordChar = '*';
            this.txtAdministratorPasswordConfirm.Size = new System.Drawing.Size(497, 22);
            this.txtAdministratorPasswordConfirm.TabIndex = 10;
            this.txtAdministratorPasswordConfirm.Text = "Password";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(19, 125);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(212, 17);
            this.label8.TabIndex = 9;
            this.label8.Text = "Administrator Password Confirm:";
            // 
            // chkInstallDemoData
            // 
            this.chkInstallDemoData.AutoSize = true;
            this.chkInstallDemoData.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkInstallDemoData.Location = new System.Drawing.Point(18, 154);
            this.chkInstallDemoData.Name = "chkInstallDemoData";
            this.chkInstallDemoData.Size = new System.Drawing.Size(145, 21);
            this.chkInstallDemoData.TabIndex = 8;
            this.chkInstallDemoData.Text = "Install Demo Data:";
            this.chkInstallDemoData.UseVisualStyleBackColor = true;
            // 
            // txtAdministratorPassword
            // 
            this.txtAdministratorPassword.Location = new System.Drawing.Point(251, 95);
            this.txtAdministratorPassword.Name = "txtAdministratorPassword";
            this.txtAdministratorPassword.PasswordChar = '*';
            this.txtAdministratorPassword.Size = new System.Drawing.Size(497, 22);
            this.txtAdministratorPassword.TabIndex = 5;
            this.txtAdministratorPassword.Text = "Password";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(19, 95);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(160, 17);
            this.label9.TabIndex = 4;
            this.label9.Text = "Administrator Password:";
            // 
            // txtDatabaseFilePathLDF
            // 
            this.txtDatabaseFilePathLDF.Location = new System.Drawing.Point(251, 58);
            this.txtDatabaseFilePathLDF.Name = "txtDatabaseFilePathLDF";
            this.txtDatabaseFilePathLDF.Size = new System.Drawing.Size(497, 22);
            this.txtDatabaseFilePathLDF.TabIndex = 3;
            this.txtDatabaseFilePathLDF.Text = "C:\\Program Files\\CollegeLive\\Database";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(19, 63);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(162, 17);
            this.label7.TabIndex = 2;
            this.label7.Text = "Database LDF File Path:";
            // 
            // txtDatabaseFilePathMDF
            // 
            this.txtDatabaseFilePathMDF.Location = new System.Drawing.Point(251, 23);
            this.txtDatabaseFilePathMDF.Name = "txtDatabaseFilePathMDF";
            this.txtDatabaseFilePathMDF.Size = new System.Drawing.Size(497, 22);
            this.txtDatabaseFilePathMDF.TabIndex = 1;
            this.txtDatabaseFilePathMDF.Text = "C:\\Program Files\\CollegeLive\\Database";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(19, 29);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(165, 17);
            this.label6.TabIndex = 0;
            this.label6.Text = "Database MDF File Path:";
            // 
            // tabConfirm
            // 
            this.tabConfirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tabConfirm.Controls.Add(this.label13);
            this.tabConfirm.Location = new System.Drawing.Point(4, 25);
            this.tabConfirm.Name = "tabConfirm";
            this.tabConfirm.Padding = new System.Windows.Forms.Padding(3);
            this.tabConfirm.Size = new System.Drawing.Size(806, 622);
            this.tabConfirm.TabIndex = 4;
            this.tabConfirm.Text = "Confirm";
            this.tabConfirm.UseVisualStyleBackColor = true;
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(19, 18);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(539, 17);
            this.label13.TabIndex = 0;
            this.label13.Text = "Ensure you are happy with the settings. Click install to start the installation pr" +
    "ocess...";
            // 
            // tabInstall
            // 
            this.tabInstall.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tabInstall.Controls.Add(this.lblInstallStep);
            this.tabInstall.Controls.Add(this.progressBarInstall);
            this.tabInstall.Location = new System.Drawing.Point(4, 25);
            this.tabInstall.Name = "tabInstall";
            this.tabInstall.Padding = new System.Windows.Forms.Padding(3);
            this.tabInstall.Size = new System.Drawing.Size(806, 622);
            this.tabInstall.TabIndex = 5;
            this.tabInstall.Text = "Install";
            this.tabInstall.UseVisualStyleBackColor = true;
            // 
            // lblInstallStep
            // 
            this.lblInstallStep.AutoSize = true;
            this.lblInstallStep.Location = new System.Drawing.Point(35, 17);
            this.lblInstallStep.Name = "lblInstallStep";
            this.lblInstallStep.Size = new System.Drawing.Size(75, 17);
            this.lblInstallStep.TabIndex = 1;
            this.lblInstallStep.Text = "Installing...";
            // 
            // progressBarInstall
            // 
            this.progressBarInstall.Location = new System.Drawing.Point(35, 55);
            this.progressBarInstall.Name = "progressBarInstall";
            this.progressBarInstall.Size = new System.Drawing.Size(715, 23);
            this.progressBarInstall.TabIndex = 0;
            // 
            // tabFinish
            // 
            this.tabFinish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tabFinish.Controls.Add(this.lblFinishMessage);
            this.tabFinish.Location = new System.Drawing.Point(4, 25);
            this.tabFinish.Name = "tabFinish";
            this.tabFinish.Padding = new System.Windows.Forms.Padding(3);
            this.tabFinish.Size = new System.Drawing.Size(806, 622);
            this.tabFinish.TabIndex = 6;
            this.tabFinish.Text = "Finish";
            this.tabFinish.UseVisualStyleBackColor = true;
            // 
            // lblFinishMessage
            // 
            this.lblFinishMessage.AutoSize = true;
            this.lblFinishMessage.Location = new System.Drawing.Point(21, 17);
            this.lblFinishMessage.MaximumSize = new System.Drawing.Size(800, 0);
            this.lblFinishMessage.Name = "lblFinishMessage";
            this.lblFinishMessage.Size = new System.Drawing.Size(391, 17);
            this.lblFinishMessage.TabIndex = 0;
            this.lblFinishMessage.Text = "The {0} has successfully completed. Please close the wizard.";
            this.lblFinishMessage.Click += new System.EventHandler(this.lblFinishMessage_Click);
            // 
            // btnNext
            // 
            this.btnNext.Location = new System.Drawing.Point(872, 677);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(94, 32);
            this.btnNext.TabIndex = 3;
            this.btnNext.Tag = "tabLicencingAgreement";
            this.btnNext.Text = "Next";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // btnPrevious
            // 
            this.btnPrevious.Location = new System.Drawing.Point(763, 677);
            this.btnPrevious.Name = "btnPrevious";
            this.btnPrevious.Size = new System.Drawing.Size(94, 32);
            this.btnPrevious.TabIndex = 4;
            this.btnPrevious.Text = "Previous";
            this.btnPrevious.UseVisualStyleBackColor = true;
            this.btnPrevious.Click += new System.EventHandler(this.btnPrevious_Click);
            // 
            // lnkAgreement
            // 
            this.lnkAgreement.BackColor = System.Drawing.SystemColors.Control;
            this.lnkAgreement.Enabled = false;
            this.lnkAgreement.Font = new System.Drawing.Font("Microsoft Sans Serif", 7.8F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lnkAgreement.Location = new System.Drawing.Point(12, 55);
            this.lnkAgreement.Name = "lnkAgreement";
            this.lnkAgreement.Size = new System.Drawing.Size(142, 17);
            this.lnkAgreement.TabIndex = 5;
            this.lnkAgreement.TabStop = true;
            this.lnkAgreement.Text = "Agreement";
            this.lnkAgreement.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkAgreement_LinkClicked);
            // 
            // lnkComponent
            // 
            this.lnkComponent.AutoSize = true;
            this.lnkComponent.Enabled = false;
            this.lnkComponent.Location = new System.Drawing.Point(12, 98);
            this.lnkComponent.Name = "lnkComponent";
            this.lnkComponent.Size = new System.Drawing.Size(87, 17);
            this.lnkComponent.TabIndex = 6;
            this.lnkComponent.TabStop = true;
            this.lnkComponent.Text = "Components";
            this.lnkComponent.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkComponent_LinkClicked);
            // 
            // lnkInstallationOption
            // 
            this.lnkInstallationOption.AutoSize = true;
            this.lnkInstallationOption.Enabled = false;
            this.lnkInstallationOption.Location = new System.Drawing.Point(12, 184);
            this.lnkInstallationOption.Name = "lnkInstallationOption";
            this.lnkInstallationOption.Size = new System.Drawing.Size(128, 17);
            this.lnkInstallationOption.TabIndex = 8;
            this.lnkInstallationOption.TabStop = true;
            this.lnkInstallationOption.Text = "Installation Options";
            this.lnkInstallationOption.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkInstallationOption_LinkClicked);
            // 
            // lnkServerDetail
            // 
            this.lnkServerDetail.AutoSize = true;
            this.lnkServerDetail.Enabled = false;
            this.lnkServerDetail.Location = new System.Drawing.Point(12, 141);
            this.lnkServerDetail.Name = "lnkServerDetail";
            this.lnkServerDetail.Size = new System.Drawing.Size(97, 17);
            this.lnkServerDetail.TabIndex = 7;
            this.lnkServerDetail.TabStop = true;
            this.lnkServerDetail.Text = "Server Details";
            this.lnkServerDetail.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkServerDetail_LinkClicked);
            // 
            // lnkConfirm
            // 
            this.lnkConfirm.AutoSize = true;
            this.lnkConfirm.Enabled = false;
            this.lnkConfirm.Location = new System.Drawing.Point(12, 231);
            this.lnkConfirm.Name = "lnkConfirm";
            this.lnkConfirm.Size = new System.Drawing.Size(56, 17);
            this.lnkConfirm.TabIndex = 9;
            this.lnkConfirm.TabStop = true;
            this.lnkConfirm.Text = "Confirm";
            this.lnkConfirm.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkConfirm_LinkClicked);
            // 
            // lnkInstall
            // 
            this.lnkInstall.AutoSize = true;
            this.lnkInstall.Enabled = false;
            this.lnkInstall.Location = new System.Drawing.Point(12, 274);
            this.lnkInstall.Name = "lnkInstall";
            this.lnkInstall.Size = new System.Drawing.Size(44, 17);
            this.lnkInstall.TabIndex = 10;
            this.lnkInstall.TabStop = true;
            this.lnkInstall.Text = "Install";
            this.lnkInstall.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkInstall_LinkClicked);
            // 
            // lnkFinish
            // 
            this.lnkFinish.AutoSize = true;
            this.lnkFinish.Enabled = false;
            this.lnkFinish.Location = new System.Drawing.Point(12, 322);
            this.lnkFinish.Name = "lnkFinish";
            this.lnkFinish.Size = new System.Drawing.Size(45, 17);
            this.lnkFinish.TabIndex = 11;
            this.lnkFinish.TabStop = true;
            this.lnkFinish.Text = "Finish";
            this.lnkFinish.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkFinish_LinkClicked);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 7.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(15, 12);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(97, 17);
            this.label1.TabIndex = 12;
            this.label1.Text = "Install Steps";
            this.label1.Click += new System.EventHandler(this.label1_Click);
            // 
            // backgroundWorkerInstall
            // 
            this.backgroundWorkerInstall.WorkerReportsProgress = true;
            // 
            // FormInstaller
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(982, 727);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.lnkFinish);
            this.Controls.Add(this.lnkInstall);
            this.Controls.Add(this.lnkConfirm);
            this.Controls.Add(this.lnkInstallationOption);
            this.Controls.Add(this.lnkServerDetail);
            this.Controls.Add(this.lnkComponent);
            this.Controls.Add(this.lnkAgreement);
            this.Controls.Add(this.btnPrevious);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.tabSteps);
            this.Controls.Add(this.btnInstall);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FormInstaller";
            this.Text = "College Live Installer";
            this.Load += new System.EventHandler(this.FormInstaller_Load);
            this.tabSteps.ResumeLayout(false);
            this.tabAgreement.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.tabComponent.ResumeLayout(false);
            this.tabComponent.PerformLayout();
            this.grpComponent.ResumeLayout(false);
            this.grpComponent.PerformLayout();
            this.grpInstallationType.ResumeLayout(false);
            this.grpInstallationType.PerformLayout();
            this.tabServerDetail.ResumeLayout(false);
            this.tabServerDetail.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdEnvironments)).EndInit();
            this.grpServer.ResumeLayout(false);
            this.grpServer.PerformLayout();
            this.tabInstallationOption.ResumeLayout(false);
            this.tabInstallationOption.PerformLayout();
            this.grpProcessAgent.ResumeLayout(false);
            this.grpProcessAgent.PerformLayout();
            this.grpWebsite.ResumeLayout(false);
            this.grpWebsite.PerformLayout();
            this.grpServerDatabase.ResumeLayout(false);
            this.grpServerDatabase.PerformLayout();
            this.tabConfirm.ResumeLayout(false);
            this.tabConfirm.PerformLayout();
            this.tabInstall.ResumeLayout(false);
            this.tabInstall.PerformLayout();
            this.tabFinish.ResumeLayout(false);
            this.tabFinish.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblAgreementHeader;
        private System.Windows.Forms.Button btnInstall;
        private BindingSource bindingSource1;
        private TabControl tabSteps;
        private TabPage tabAgreement;
        private CheckBox chkLicenceAgreement;
        private TabPage tabComponent;
        private Button btnNext;
        private Button btnPrevious;
        private GroupBox grpComponent;
        private CheckBox chkComponentProcessAgent;
        private CheckBox chkComponentWebsite;
        private CheckBox chkComponentDatabase;
        private GroupBox grpInstallationType;
        private RadioButton rbUpgrade;
        private RadioButton rbInstall;
        private TabPage tabServerDetail;
        private GroupBox grpServer;
        private TextBox txtSQLServerUserName;
        private Label label3;
        private Label label2;
        private TextBox txtServerName;
        private CheckBox chkServerWindowsAuthentication;
        private TextBox txtSQLServerUserPassword;
        private Label label4;
        private DataGridView grdEnvironments;
        private DataGridViewTextBoxColumn Environment;
        private Label lblEnvironments;
        private TabPage tabInstallationOption;
        private GroupBox grpServerDatabase;
        private TextBox txtDatabaseFilePathMDF;
        private Label label6;
        private TextBox txtDatabaseFilePathLDF;
        private Label label7;
        private TextBox txtCollegeLiveUserPassword;
        private Label lblCollegeLiveUserPassword;
        private TextBox txtAdministratorPassword;
        private Label label9;
        private GroupBox grpWebsite;
        private ComboBox ddlWebsite;
        private Label lblWebsite;
        private CheckBox chkWebAppWindowsAuthentication;
        private TextBox txtWebAppFilePath;
        private Label label11;
        private GroupBox grpProcessAgent;
        private TextBox txtProcessAgentFilePath;
        private Label label12;
        private LinkLabel lnkAgreement;
        private LinkLabel lnkAgreemnt;
        private LinkLabel lnkComponent;
        private LinkLabel lnkInstallationOption;
        private LinkLabel lnkServerDetail;
        private TabPage tabConfirm;
        private Label label13;
        private TabPage tabInstall;
        private Label lblInstallStep;
        private ProgressBar progressBarInstall;
        private LinkLabel lnkConfirm;
        private TabPage tabFinish;
        private Label lblFinishMessage;
        private LinkLabel lnkInstall;
        private LinkLabel lnkFinish;
        private CheckBox chkInstallDemoData;
        private Label label1;
        private TextBox txtCollegeLiveUserPasswordConfirm;
        private Label lblCollegeLiveUserPasswordConfirm;
        private TextBox txtAdministratorPasswordConfirm;
        private Label label8;
        private BackgroundWorker backgroundWorkerInstall;
        private PictureBox pictureBox1;

        private Label lblLicenceFilePath;
        private TextBox txtLicenceFilePath;
        private Label lblInstructionServerDetails;
        private Label lblInstructionInstallationOptions;
    }
}
