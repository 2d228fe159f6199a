namespace WebESecureBar
{
    partial class frm_wait
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label label1;
        private CPRGB.LoadingCircle WaitCircle;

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
            this.label1 = new System.Windows.Forms.Label();
            this.WaitCircle = new CPRGB.LoadingCircle();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.BackColor = System.Drawing.Color.Transparent;
            this.label1.Font = new System.Drawing.Font("Bookman Old Style", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = System.Drawing.Color.White;
            this.label1.Location = new System.Drawing.Point(61, 11);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(149, 22);
            this.label1.TabIndex = 45;
            this.label1.Text = "Please Wait ...";
            // 
            // WaitCircle
            // 
            this.WaitCircle.Active = true;
            this.WaitCircle.BackColor = System.Drawing.Color.Transparent;
            this.WaitCircle.Color = System.Drawing.Color.DeepSkyBlue;
            this.WaitCircle.ForeColor = System.Drawing.Color.Red;
            this.WaitCircle.InnerCircleRadius = 8;
            this.WaitCircle.Location = new System.Drawing.Point(-13, -22);
            this.WaitCircle.Name = "WaitCircle";
            this.WaitCircle.NumberSpoke = 24;
            this.WaitCircle.OuterCircleRadius = 9;
            this.WaitCircle.RotationSpeed = 30;
            this.WaitCircle.Size = new System.Drawing.Size(77, 91);
            this.WaitCircle.SpokeThickness = 4;
            this.WaitCircle.StylePreset = CPRGB.LoadingCircle.StylePresets.IE7;
            this.WaitCircle.TabIndex = 48;
            this.WaitCircle.Text = "Please wait...";
            // 
            // frm_wait
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(216, 46);
            this.ControlBox = false;
            this.Controls.Add(this.WaitCircle);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "frm_wait";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "frm_wait";
            this.Load += new System.EventHandler(this.frm_wait_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
