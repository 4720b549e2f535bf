namespace PrinoRix
{
    partial class formHsmsState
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.txtState = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            //
            //timer1
            //
            this.timer1.Interval = 3000;
            //
            //txtState
            //
            this.txtState.Font = new System.Drawing.Font("MS UI Gothic", 12.0F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.txtState.ForeColor = System.Drawing.Color.Green;
            this.txtState.Location = new System.Drawing.Point(12, 12);
            this.txtState.Name = "txtState";
            this.txtState.Size = new System.Drawing.Size(268, 23);
            this.txtState.TabIndex = 1;
            this.txtState.TabStop = false;
            //
            //formHsmsState
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 12.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(289, 98);
            this.Controls.Add(this.txtState);
            this.Name = "formHsmsState";
            this.Text = "formHsmsState";
            this.Load += new System.EventHandler(this.formHsmsState_Load);
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.TextBox txtState;
    }
}
