/*
 * Shows a path test result: a heading with success or failure text and icon, and one list row per
 * individual test. The two hidden picture boxes serve only as sources for the heading icons.
 */
using Krypton.Toolkit;
using Obmeno.Core.Models.MultiFSBrowser;

namespace Obmeno.Controls.Locations
{
    public class LocationTest : UserControl
    {
        private KryptonLabel kryptonLabel1;
        private ListView lvResults;
        private ColumnHeader colTest;
        private ColumnHeader colMessage;
        private KryptonLabel klblResult;
        private PictureBox picSuccess;
        private PictureBox picFailure;
        private ImageList il16;
        private System.ComponentModel.IContainer components = null;

        public LocationTest()
        {
            InitializeComponent();
        }
        public void Initialize(PathTestResult result)
        {
            // Clearing first makes repeated calls replace the rows rather than add to them.
            lvResults.Items.Clear();

            if (result.Success)
            {
                klblResult.Text = "All Tests have Succeeded.";
                klblResult.Values.Image = picSuccess.Image;
            }
            else
            {
                klblResult.Text = "Problems were encountered.";
                klblResult.Values.Image = picFailure.Image;
            }

            foreach (var testresult in result.Tests)
            {
                var li = lvResults.Items.Add(testresult.TestName);
                li.SubItems.Add(testresult.Message);

                // Null status maps to 0 (information icon), true to 1 (tick), false to 2 (error),
                // following the image list keys set in InitializeComponent.
                li.ImageIndex = testresult.Status is null ? 0 : (bool)testresult.Status ? 1 : 2;
                li.StateImageIndex = li.ImageIndex;
            }
        }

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LocationTest));
            this.kryptonLabel1 = new KryptonLabel();
            this.lvResults = new ListView();
            this.colTest = new ColumnHeader();
            this.colMessage = new ColumnHeader();
            this.il16 = new ImageList(this.components);
            this.klblResult = new KryptonLabel();
            this.picSuccess = new PictureBox();
            this.picFailure = new PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.picSuccess)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picFailure)).BeginInit();
            this.SuspendLayout();
            // 
            // kryptonLabel1
            // 
            this.kryptonLabel1.Location = new Point(4, 81);
            this.kryptonLabel1.Margin = new Padding(4, 3, 4, 3);
            this.kryptonLabel1.Name = "kryptonLabel1";
            this.kryptonLabel1.Size = new Size(146, 20);
            this.kryptonLabel1.TabIndex = 83;
            this.kryptonLabel1.Values.Text = "Location testing Details...";
            // 
            // lvResults
            // 
            this.lvResults.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom)
            | AnchorStyles.Left)
            | AnchorStyles.Right)));
            this.lvResults.Columns.AddRange(new ColumnHeader[] {
            this.colTest,
            this.colMessage});
            this.lvResults.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            this.lvResults.Location = new Point(0, 111);
            this.lvResults.Margin = new Padding(4, 3, 4, 3);
            this.lvResults.Name = "lvResults";
            this.lvResults.Size = new Size(537, 223);
            this.lvResults.SmallImageList = this.il16;
            this.lvResults.TabIndex = 82;
            this.lvResults.UseCompatibleStateImageBehavior = false;
            this.lvResults.View = View.Details;
            // 
            // colTest
            // 
            this.colTest.Text = "Test";
            this.colTest.Width = 280;
            // 
            // colMessage
            // 
            this.colMessage.Text = "Message";
            this.colMessage.Width = 376;
            // 
            // il16
            // 
            this.il16.ColorDepth = ColorDepth.Depth32Bit;
            this.il16.ImageStream = ((ImageListStreamer)(resources.GetObject("il16.ImageStream")));
            this.il16.TransparentColor = Color.Transparent;
            this.il16.Images.SetKeyName(0, "information-icon.png");
            this.il16.Images.SetKeyName(1, "tickstatus.png");
            this.il16.Images.SetKeyName(2, "errorstatus.png");
            // 
            // klblResult
            // 
            this.klblResult.LabelStyle = LabelStyle.TitleControl;
            this.klblResult.Location = new Point(4, 3);
            this.klblResult.Margin = new Padding(4, 3, 4, 3);
            this.klblResult.Name = "klblResult";
            this.klblResult.Size = new Size(284, 50);
            this.klblResult.TabIndex = 81;
            this.klblResult.Values.Image = ((Image)(resources.GetObject("klblResult.Values.Image")));
            this.klblResult.Values.Text = "All Tests have Succeeded.";
            // 
            // picSuccess
            // 
            this.picSuccess.Image = ((Image)(resources.GetObject("picSuccess.Image")));
            this.picSuccess.Location = new Point(476, 5);
            this.picSuccess.Margin = new Padding(4, 3, 4, 3);
            this.picSuccess.Name = "picSuccess";
            this.picSuccess.Size = new Size(48, 48);
            this.picSuccess.SizeMode = PictureBoxSizeMode.AutoSize;
            this.picSuccess.TabIndex = 79;
            this.picSuccess.TabStop = false;
            this.picSuccess.Visible = false;
            // 
            // picFailure
            // 
            this.picFailure.Image = ((Image)(resources.GetObject("picFailure.Image")));
            this.picFailure.Location = new Point(420, 5);
            this.picFailure.Margin = new Padding(4, 3, 4, 3);
            this.picFailure.Name = "picFailure";
            this.picFailure.Size = new Size(48, 48);
            this.picFailure.SizeMode = PictureBoxSizeMode.AutoSize;
            this.picFailure.TabIndex = 80;
            this.picFailure.TabStop = false;
            this.picFailure.Visible = false;
            // 
            // LocationTest
            // 
            this.AutoScaleDimensions = new SizeF(7F, 15F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.kryptonLabel1);
            this.Controls.Add(this.lvResults);
            this.Controls.Add(this.klblResult);
            this.Controls.Add(this.picSuccess);
            this.Controls.Add(this.picFailure);
            this.Margin = new Padding(4, 3, 4, 3);
            this.Name = "LocationTest";
            this.Size = new Size(537, 338);
            ((System.ComponentModel.ISupportInitialize)(this.picSuccess)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picFailure)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
