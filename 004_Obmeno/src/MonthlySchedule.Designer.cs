namespace Obmeno;

partial class MonthlySchedule
{
    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing) {
        try {        
            if (disposing && (components != null)) {
                components.Dispose();
            }
        } finally {
            base.Dispose(disposing); 
        }
    }


    #region Component Designer generated code
    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
        this.KryptonLabel1 = new Krypton.Toolkit.KryptonLabel();
        this.kcmnuMonths = new Krypton.Toolkit.KryptonContextMenu();
        this.KryptonLabel2 = new Krypton.Toolkit.KryptonLabel();
        this.kdbMonths = new Krypton.Toolkit.KryptonDropButton();
        this.kdbDays = new Krypton.Toolkit.KryptonDropButton();
        this.kcmuDays = new Krypton.Toolkit.KryptonContextMenu();
        this.SuspendLayout();
        // 
        // KryptonLabel1
        // 
        this.KryptonLabel1.KryptonContextMenu = this.kcmnuMonths;
        this.KryptonLabel1.Location = new System.Drawing.Point(4, 7);
        this.KryptonLabel1.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.KryptonLabel1.Name = "KryptonLabel1";
        this.KryptonLabel1.Size = new System.Drawing.Size(52, 20);
        this.KryptonLabel1.TabIndex = 73;
        this.KryptonLabel1.Values.Text = "Months";
        // 
        // KryptonLabel2
        // 
        this.KryptonLabel2.Location = new System.Drawing.Point(4, 38);
        this.KryptonLabel2.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.KryptonLabel2.Name = "KryptonLabel2";
        this.KryptonLabel2.Size = new System.Drawing.Size(37, 20);
        this.KryptonLabel2.TabIndex = 75;
        this.KryptonLabel2.Values.Text = "Days";
        // 
        // kdbMonths
        // 
        this.kdbMonths.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
        this.kdbMonths.ButtonStyle = Krypton.Toolkit.ButtonStyle.Form;
        this.kdbMonths.KryptonContextMenu = this.kcmnuMonths;
        this.kdbMonths.Location = new System.Drawing.Point(77, 6);
        this.kdbMonths.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.kdbMonths.Name = "kdbMonths";
        this.kdbMonths.Size = new System.Drawing.Size(158, 22);
        this.kdbMonths.Splitter = false;
        this.kdbMonths.TabIndex = 76;
        this.kdbMonths.Values.Text = "Select Months";
        // 
        // kdbDays
        // 
        this.kdbDays.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
        this.kdbDays.ButtonStyle = Krypton.Toolkit.ButtonStyle.Form;
        this.kdbDays.KryptonContextMenu = this.kcmuDays;
        this.kdbDays.Location = new System.Drawing.Point(77, 37);
        this.kdbDays.Margin = new System.Windows.Forms.Padding(4, 3, 4, 3);
        this.kdbDays.Name = "kdbDays";
        this.kdbDays.Size = new System.Drawing.Size(158, 22);
        this.kdbDays.Splitter = false;
        this.kdbDays.TabIndex = 77;
        this.kdbDays.Values.Text = "Select Days";
        // 
        // MonthlySchedule
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.Controls.Add(this.kdbDays);
        this.Controls.Add(this.kdbMonths);
        this.Controls.Add(this.KryptonLabel2);
        this.Controls.Add(this.KryptonLabel1);
        this.MinimumSize = new System.Drawing.Size(240, 65);
        this.Name = "MonthlySchedule";
        this.Size = new System.Drawing.Size(240, 65);
        this.ResumeLayout(false);
        this.PerformLayout();

    }
    #endregion

    internal Krypton.Toolkit.KryptonLabel KryptonLabel1;
    internal Krypton.Toolkit.KryptonLabel KryptonLabel2;
    internal Krypton.Toolkit.KryptonContextMenu kcmnuMonths;
    internal Krypton.Toolkit.KryptonDropButton kdbMonths;
    internal Krypton.Toolkit.KryptonDropButton kdbDays;
    internal Krypton.Toolkit.KryptonContextMenu kcmuDays;
}
