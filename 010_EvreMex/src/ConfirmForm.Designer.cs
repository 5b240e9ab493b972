namespace EvreMex
{
    partial class ConfirmForm
    {
        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConfirmForm));
            this.btnConfirmPrev = new System.Windows.Forms.Button();
            this.btnConfirmFinish = new System.Windows.Forms.Button();
            this.lblHeading = new System.Windows.Forms.Label();
            this.lblInfo1 = new System.Windows.Forms.Label();
            this.lblInfo2 = new System.Windows.Forms.Label();
            this.lblInfo3 = new System.Windows.Forms.Label();
            this.lblInfo4 = new System.Windows.Forms.Label();
            this.lblInfo5 = new System.Windows.Forms.Label();
            this.lblInfo6 = new System.Windows.Forms.Label();
            this.lblInfo7 = new System.Windows.Forms.Label();
            this.lblInfo8 = new System.Windows.Forms.Label();
            this.lblInfo9 = new System.Windows.Forms.Label();
            this.lblInfo10 = new System.Windows.Forms.Label();
            this.btnOpenFolder = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // btnConfirmPrev
            // 
            this.btnConfirmPrev.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnConfirmPrev.Location = new System.Drawing.Point(11, 512);
            this.btnConfirmPrev.Name = "btnConfirmPrev";
            this.btnConfirmPrev.Size = new System.Drawing.Size(125, 36);
            this.btnConfirmPrev.TabIndex = 16;
            this.btnConfirmPrev.Text = "Previous";
            this.btnConfirmPrev.UseVisualStyleBackColor = true;
            this.btnConfirmPrev.Click += new System.EventHandler(this.btnConfirmPrev_Click);
            // 
            // btnConfirmFinish
            // 
            this.btnConfirmFinish.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnConfirmFinish.Location = new System.Drawing.Point(906, 512);
            this.btnConfirmFinish.Name = "btnConfirmFinish";
            this.btnConfirmFinish.Size = new System.Drawing.Size(128, 36);
            this.btnConfirmFinish.TabIndex = 17;
            this.btnConfirmFinish.Text = "Finish";
            this.btnConfirmFinish.UseVisualStyleBackColor = true;
            this.btnConfirmFinish.Click += new System.EventHandler(this.btnConfirmFinish_Click);
            // 
            // lblHeading
            // 
            this.lblHeading.AutoSize = true;
            this.lblHeading.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHeading.Location = new System.Drawing.Point(97, 43);
            this.lblHeading.Name = "lblHeading";
            this.lblHeading.Size = new System.Drawing.Size(551, 20);
            this.lblHeading.TabIndex = 18;
            this.lblHeading.Text = "Please check the details below, then click 'Finish' to complete the Install:";
            // 
            // lblInfo1
            // 
            this.lblInfo1.AutoSize = true;
            this.lblInfo1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo1.Location = new System.Drawing.Point(105, 94);
            this.lblInfo1.Name = "lblInfo1";
            this.lblInfo1.Size = new System.Drawing.Size(87, 20);
            this.lblInfo1.TabIndex = 18;
            this.lblInfo1.Text = "Mode Title";
            // 
            // lblInfo2
            // 
            this.lblInfo2.AutoSize = true;
            this.lblInfo2.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo2.Location = new System.Drawing.Point(157, 130);
            this.lblInfo2.Name = "lblInfo2";
            this.lblInfo2.Size = new System.Drawing.Size(21, 20);
            this.lblInfo2.TabIndex = 18;
            this.lblInfo2.Text = "...";
            // 
            // lblInfo3
            // 
            this.lblInfo3.AutoSize = true;
            this.lblInfo3.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo3.Location = new System.Drawing.Point(157, 169);
            this.lblInfo3.Name = "lblInfo3";
            this.lblInfo3.Size = new System.Drawing.Size(21, 20);
            this.lblInfo3.TabIndex = 18;
            this.lblInfo3.Text = "...";
            // 
            // lblInfo4
            // 
            this.lblInfo4.AutoSize = true;
            this.lblInfo4.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo4.Location = new System.Drawing.Point(157, 206);
            this.lblInfo4.Name = "lblInfo4";
            this.lblInfo4.Size = new System.Drawing.Size(21, 20);
            this.lblInfo4.TabIndex = 18;
            this.lblInfo4.Text = "...";
            // 
            // lblInfo5
            // 
            this.lblInfo5.AutoSize = true;
            this.lblInfo5.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo5.Location = new System.Drawing.Point(157, 245);
            this.lblInfo5.Name = "lblInfo5";
            this.lblInfo5.Size = new System.Drawing.Size(21, 20);
            this.lblInfo5.TabIndex = 18;
            this.lblInfo5.Text = "...";
            // 
            // lblInfo6
            // 
            this.lblInfo6.AutoSize = true;
            this.lblInfo6.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo6.Location = new System.Drawing.Point(157, 285);
            this.lblInfo6.Name = "lblInfo6";
            this.lblInfo6.Size = new System.Drawing.Size(21, 20);
            this.lblInfo6.TabIndex = 18;
            this.lblInfo6.Text = "...";
            // 
            // lblInfo7
            // 
            this.lblInfo7.AutoSize = true;
            this.lblInfo7.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo7.Location = new System.Drawing.Point(157, 321);
            this.lblInfo7.Name = "lblInfo7";
            this.lblInfo7.Size = new System.Drawing.Size(58, 20);
            this.lblInfo7.TabIndex = 18;
            this.lblInfo7.Text = "Notes:";
            this.lblInfo7.Click += new System.EventHandler(this.lblInfo7_Click);
            // 
            // lblInfo8
            // 
            this.lblInfo8.AutoSize = true;
            this.lblInfo8.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo8.Location = new System.Drawing.Point(157, 356);
            this.lblInfo8.Name = "lblInfo8";
            this.lblInfo8.Size = new System.Drawing.Size(543, 20);
            this.lblInfo8.TabIndex = 18;
            this.lblInfo8.Text = "  - It is recommended you make a backup of the existing Website Folder";
            // 
            // lblInfo9
            // 
            this.lblInfo9.AutoSize = true;
            this.lblInfo9.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo9.Location = new System.Drawing.Point(157, 394);
            this.lblInfo9.Name = "lblInfo9";
            this.lblInfo9.Size = new System.Drawing.Size(343, 20);
            this.lblInfo9.TabIndex = 19;
            this.lblInfo9.Text = "  - The current 'Web.config' will be preserved";
            // 
            // lblInfo10
            // 
            this.lblInfo10.AutoSize = true;
            this.lblInfo10.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo10.Location = new System.Drawing.Point(157, 433);
            this.lblInfo10.Name = "lblInfo10";
            this.lblInfo10.Size = new System.Drawing.Size(21, 20);
            this.lblInfo10.TabIndex = 20;
            this.lblInfo10.Text = "...";
            // 
            // btnOpenFolder
            // 
            this.btnOpenFolder.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnOpenFolder.Location = new System.Drawing.Point(773, 347);
            this.btnOpenFolder.Name = "btnOpenFolder";
            this.btnOpenFolder.Size = new System.Drawing.Size(42, 31);
            this.btnOpenFolder.TabIndex = 21;
            this.btnOpenFolder.Text = "...";
            this.toolTip1.SetToolTip(this.btnOpenFolder, "Open Folder in File Explorer");
            this.btnOpenFolder.UseVisualStyleBackColor = true;
            this.btnOpenFolder.Click += new System.EventHandler(this.btnOpenFolder_Click);
            // 
            // ConfirmForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1046, 560);
            this.Controls.Add(this.btnOpenFolder);
            this.Controls.Add(this.lblInfo10);
            this.Controls.Add(this.lblInfo9);
            this.Controls.Add(this.lblInfo8);
            this.Controls.Add(this.lblInfo7);
            this.Controls.Add(this.lblInfo6);
            this.Controls.Add(this.lblInfo5);
            this.Controls.Add(this.lblInfo4);
            this.Controls.Add(this.lblInfo3);
            this.Controls.Add(this.lblInfo2);
            this.Controls.Add(this.lblInfo1);
            this.Controls.Add(this.lblHeading);
            this.Controls.Add(this.btnConfirmFinish);
            this.Controls.Add(this.btnConfirmPrev);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "ConfirmForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "OneGradePlus Installer - Confirm";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Button btnConfirmPrev;
        private System.Windows.Forms.Button btnConfirmFinish;
        private System.Windows.Forms.Label lblHeading;
        private System.Windows.Forms.Label lblInfo1;
        private System.Windows.Forms.Label lblInfo2;
        private System.Windows.Forms.Label lblInfo3;
        private System.Windows.Forms.Label lblInfo4;
        private System.Windows.Forms.Label lblInfo5;
        private System.Windows.Forms.Label lblInfo6;
        private System.Windows.Forms.Label lblInfo7;
        private System.Windows.Forms.Label lblInfo8;
        private System.Windows.Forms.Label lblInfo9;
        private System.Windows.Forms.Label lblInfo10;
        private System.Windows.Forms.Button btnOpenFolder;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
