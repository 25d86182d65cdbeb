namespace velvatix.UI.HR
{
    partial class EMPUI
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.EmpDesc0Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc0KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc1Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc1KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc2Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc2KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc3Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc3KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc4Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc4KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc5Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc5KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc6Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc6KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc7Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc7KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc8Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc8KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDesc9Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDesc9KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpNote1Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpNote1KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpNote2Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpNote2KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpNote3Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpNote3KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpNote4Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpNote4KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpNote5Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpNote5KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EmpDate0Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDate0KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EMPLink0 = new velvatix.UI.CalendarLink();
            this.EmpPeriod0Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpPeriod0KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.PeriodLink0 = new velvatix.UI.PeriodLink();
            this.EmpDate1Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDate1KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EMPLink1 = new velvatix.UI.CalendarLink();
            this.EmpPeriod1Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpPeriod1KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.PeriodLink1 = new velvatix.UI.PeriodLink();
            this.EmpDate2Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDate2KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EMPLink2 = new velvatix.UI.CalendarLink();
            this.EmpPeriod2Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpPeriod2KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.PeriodLink2 = new velvatix.UI.PeriodLink();
            this.EmpDate3Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDate3KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EMPLink3 = new velvatix.UI.CalendarLink();
            this.EmpPeriod3Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpPeriod3KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.PeriodLink3 = new velvatix.UI.PeriodLink();
            this.EmpDate4Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpDate4KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.EMPLink4 = new velvatix.UI.CalendarLink();
            this.EmpPeriod4Label = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.EmpPeriod4KryptonTextBox = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.PeriodLink4 = new velvatix.UI.PeriodLink();
            this.WP.SuspendLayout();
            this.SuspendLayout();
            // 
            // WP
            // 
            this.WP.Controls.Add(this.EmpDesc0Label);
            this.WP.Controls.Add(this.EmpDesc0KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc1Label);
            this.WP.Controls.Add(this.EmpDesc1KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc2Label);
            this.WP.Controls.Add(this.EmpDesc2KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc3Label);
            this.WP.Controls.Add(this.EmpDesc3KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc4Label);
            this.WP.Controls.Add(this.EmpDesc4KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc5Label);
            this.WP.Controls.Add(this.EmpDesc5KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc6Label);
            this.WP.Controls.Add(this.EmpDesc6KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc7Label);
            this.WP.Controls.Add(this.EmpDesc7KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc8Label);
            this.WP.Controls.Add(this.EmpDesc8KryptonTextBox);
            this.WP.Controls.Add(this.EmpDesc9Label);
            this.WP.Controls.Add(this.EmpDesc9KryptonTextBox);
            this.WP.Controls.Add(this.EmpNote1Label);
            this.WP.Controls.Add(this.EmpNote1KryptonTextBox);
            this.WP.Controls.Add(this.EmpNote2Label);
            this.WP.Controls.Add(this.EmpNote2KryptonTextBox);
            this.WP.Controls.Add(this.EmpNote3Label);
            this.WP.Controls.Add(this.EmpNote3KryptonTextBox);
            this.WP.Controls.Add(this.EmpNote4Label);
            this.WP.Controls.Add(this.EmpNote4KryptonTextBox);
            this.WP.Controls.Add(this.EmpNote5Label);
            this.WP.Controls.Add(this.EmpNote5KryptonTextBox);
            this.WP.Controls.Add(this.EmpDate0Label);
            this.WP.Controls.Add(this.EmpDate0KryptonTextBox);
            this.WP.Controls.Add(this.EMPLink0);
            this.WP.Controls.Add(this.EmpPeriod0Label);
            this.WP.Controls.Add(this.EmpPeriod0KryptonTextBox);
            this.WP.Controls.Add(this.PeriodLink0);
            this.WP.Controls.Add(this.EmpDate1Label);
            this.WP.Controls.Add(this.EmpDate1KryptonTextBox);
            this.WP.Controls.Add(this.EMPLink1);
            this.WP.Controls.Add(this.EmpPeriod1Label);
            this.WP.Controls.Add(this.EmpPeriod1KryptonTextBox);
            this.WP.Controls.Add(this.PeriodLink1);
            this.WP.Controls.Add(this.EmpDate2Label);
            this.WP.Controls.Add(this.EmpDate2KryptonTextBox);
            this.WP.Controls.Add(this.EMPLink2);
            this.WP.Controls.Add(this.EmpPeriod2Label);
            this.WP.Controls.Add(this.EmpPeriod2KryptonTextBox);
            this.WP.Controls.Add(this.PeriodLink2);
            this.WP.Controls.Add(this.EmpDate3Label);
            this.WP.Controls.Add(this.EmpDate3KryptonTextBox);
            this.WP.Controls.Add(this.EMPLink3);
            this.WP.Controls.Add(this.EmpPeriod3Label);
            this.WP.Controls.Add(this.EmpPeriod3KryptonTextBox);
            this.WP.Controls.Add(this.PeriodLink3);
            this.WP.Controls.Add(this.EmpDate4Label);
            this.WP.Controls.Add(this.EmpDate4KryptonTextBox);
            this.WP.Controls.Add(this.EMPLink4);
            this.WP.Controls.Add(this.EmpPeriod4Label);
            this.WP.Controls.Add(this.EmpPeriod4KryptonTextBox);
            this.WP.Controls.Add(this.PeriodLink4);
            // 
            // EmpDesc0Label
            // 
            this.EmpDesc0Label.Location = new System.Drawing.Point(20, 18);
            this.EmpDesc0Label.Name = "EmpDesc0Label";
            this.EmpDesc0Label.Values.Text = "Emp Desc0:";
            // 
            // EmpDesc0KryptonTextBox
            // 
            this.EmpDesc0KryptonTextBox.Location = new System.Drawing.Point(130, 16);
            this.EmpDesc0KryptonTextBox.Name = "EmpDesc0KryptonTextBox";
            this.EmpDesc0KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc0KryptonTextBox.TabIndex = 0;
            // 
            // EmpDesc1Label
            // 
            this.EmpDesc1Label.Location = new System.Drawing.Point(20, 48);
            this.EmpDesc1Label.Name = "EmpDesc1Label";
            this.EmpDesc1Label.Values.Text = "Emp Desc1:";
            // 
            // EmpDesc1KryptonTextBox
            // 
            this.EmpDesc1KryptonTextBox.Location = new System.Drawing.Point(130, 46);
            this.EmpDesc1KryptonTextBox.Name = "EmpDesc1KryptonTextBox";
            this.EmpDesc1KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc1KryptonTextBox.TabIndex = 1;
            // 
            // EmpDesc2Label
            // 
            this.EmpDesc2Label.Location = new System.Drawing.Point(20, 78);
            this.EmpDesc2Label.Name = "EmpDesc2Label";
            this.EmpDesc2Label.Values.Text = "Emp Desc2:";
            // 
            // EmpDesc2KryptonTextBox
            // 
            this.EmpDesc2KryptonTextBox.Location = new System.Drawing.Point(130, 76);
            this.EmpDesc2KryptonTextBox.Name = "EmpDesc2KryptonTextBox";
            this.EmpDesc2KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc2KryptonTextBox.TabIndex = 2;
            // 
            // EmpDesc3Label
            // 
            this.EmpDesc3Label.Location = new System.Drawing.Point(20, 108);
            this.EmpDesc3Label.Name = "EmpDesc3Label";
            this.EmpDesc3Label.Values.Text = "Emp Desc3:";
            // 
            // EmpDesc3KryptonTextBox
            // 
            this.EmpDesc3KryptonTextBox.Location = new System.Drawing.Point(130, 106);
            this.EmpDesc3KryptonTextBox.Name = "EmpDesc3KryptonTextBox";
            this.EmpDesc3KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc3KryptonTextBox.TabIndex = 3;
            // 
            // EmpDesc4Label
            // 
            this.EmpDesc4Label.Location = new System.Drawing.Point(20, 138);
            this.EmpDesc4Label.Name = "EmpDesc4Label";
            this.EmpDesc4Label.Values.Text = "Emp Desc4:";
            // 
            // EmpDesc4KryptonTextBox
            // 
            this.EmpDesc4KryptonTextBox.Location = new System.Drawing.Point(130, 136);
            this.EmpDesc4KryptonTextBox.Name = "EmpDesc4KryptonTextBox";
            this.EmpDesc4KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc4KryptonTextBox.TabIndex = 4;
            // 
            // EmpDesc5Label
            // 
            this.EmpDesc5Label.Location = new System.Drawing.Point(20, 168);
            this.EmpDesc5Label.Name = "EmpDesc5Label";
            this.EmpDesc5Label.Values.Text = "Emp Desc5:";
            // 
            // EmpDesc5KryptonTextBox
            // 
            this.EmpDesc5KryptonTextBox.Location = new System.Drawing.Point(130, 166);
            this.EmpDesc5KryptonTextBox.Name = "EmpDesc5KryptonTextBox";
            this.EmpDesc5KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc5KryptonTextBox.TabIndex = 5;
            // 
            // EmpDesc6Label
            // 
            this.EmpDesc6Label.Location = new System.Drawing.Point(20, 198);
            this.EmpDesc6Label.Name = "EmpDesc6Label";
            this.EmpDesc6Label.Values.Text = "Emp Desc6:";
            // 
            // EmpDesc6KryptonTextBox
            // 
            this.EmpDesc6KryptonTextBox.Location = new System.Drawing.Point(130, 196);
            this.EmpDesc6KryptonTextBox.Name = "EmpDesc6KryptonTextBox";
            this.EmpDesc6KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc6KryptonTextBox.TabIndex = 6;
            // 
            // EmpDesc7Label
            // 
            this.EmpDesc7Label.Location = new System.Drawing.Point(20, 228);
            this.EmpDesc7Label.Name = "EmpDesc7Label";
            this.EmpDesc7Label.Values.Text = "Emp Desc7:";
            // 
            // EmpDesc7KryptonTextBox
            // 
            this.EmpDesc7KryptonTextBox.Location = new System.Drawing.Point(130, 226);
            this.EmpDesc7KryptonTextBox.Name = "EmpDesc7KryptonTextBox";
            this.EmpDesc7KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc7KryptonTextBox.TabIndex = 7;
            // 
            // EmpDesc8Label
            // 
            this.EmpDesc8Label.Location = new System.Drawing.Point(20, 258);
            this.EmpDesc8Label.Name = "EmpDesc8Label";
            this.EmpDesc8Label.Values.Text = "Emp Desc8:";
            // 
            // EmpDesc8KryptonTextBox
            // 
            this.EmpDesc8KryptonTextBox.Location = new System.Drawing.Point(130, 256);
            this.EmpDesc8KryptonTextBox.Name = "EmpDesc8KryptonTextBox";
            this.EmpDesc8KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc8KryptonTextBox.TabIndex = 8;
            // 
            // EmpDesc9Label
            // 
            this.EmpDesc9Label.Location = new System.Drawing.Point(20, 288);
            this.EmpDesc9Label.Name = "EmpDesc9Label";
            this.EmpDesc9Label.Values.Text = "Emp Desc9:";
            // 
            // EmpDesc9KryptonTextBox
            // 
            this.EmpDesc9KryptonTextBox.Location = new System.Drawing.Point(130, 286);
            this.EmpDesc9KryptonTextBox.Name = "EmpDesc9KryptonTextBox";
            this.EmpDesc9KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpDesc9KryptonTextBox.TabIndex = 9;
            // 
            // EmpNote1Label
            // 
            this.EmpNote1Label.Location = new System.Drawing.Point(20, 318);
            this.EmpNote1Label.Name = "EmpNote1Label";
            this.EmpNote1Label.Values.Text = "Emp Note1:";
            // 
            // EmpNote1KryptonTextBox
            // 
            this.EmpNote1KryptonTextBox.Location = new System.Drawing.Point(130, 316);
            this.EmpNote1KryptonTextBox.Name = "EmpNote1KryptonTextBox";
            this.EmpNote1KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpNote1KryptonTextBox.TabIndex = 10;
            // 
            // EmpNote2Label
            // 
            this.EmpNote2Label.Location = new System.Drawing.Point(20, 348);
            this.EmpNote2Label.Name = "EmpNote2Label";
            this.EmpNote2Label.Values.Text = "Emp Note2:";
            // 
            // EmpNote2KryptonTextBox
            // 
            this.EmpNote2KryptonTextBox.Location = new System.Drawing.Point(130, 346);
            this.EmpNote2KryptonTextBox.Name = "EmpNote2KryptonTextBox";
            this.EmpNote2KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpNote2KryptonTextBox.TabIndex = 11;
            // 
            // EmpNote3Label
            // 
            this.EmpNote3Label.Location = new System.Drawing.Point(20, 378);
            this.EmpNote3Label.Name = "EmpNote3Label";
            this.EmpNote3Label.Values.Text = "Emp Note3:";
            // 
            // EmpNote3KryptonTextBox
            // 
            this.EmpNote3KryptonTextBox.Location = new System.Drawing.Point(130, 376);
            this.EmpNote3KryptonTextBox.Name = "EmpNote3KryptonTextBox";
            this.EmpNote3KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpNote3KryptonTextBox.TabIndex = 12;
            // 
            // EmpNote4Label
            // 
            this.EmpNote4Label.Location = new System.Drawing.Point(20, 408);
            this.EmpNote4Label.Name = "EmpNote4Label";
            this.EmpNote4Label.Values.Text = "Emp Note4:";
            // 
            // EmpNote4KryptonTextBox
            // 
            this.EmpNote4KryptonTextBox.Location = new System.Drawing.Point(130, 406);
            this.EmpNote4KryptonTextBox.Name = "EmpNote4KryptonTextBox";
            this.EmpNote4KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpNote4KryptonTextBox.TabIndex = 13;
            // 
            // EmpNote5Label
            // 
            this.EmpNote5Label.Location = new System.Drawing.Point(20, 438);
            this.EmpNote5Label.Name = "EmpNote5Label";
            this.EmpNote5Label.Values.Text = "Emp Note5:";
            // 
            // EmpNote5KryptonTextBox
            // 
            this.EmpNote5KryptonTextBox.Location = new System.Drawing.Point(130, 436);
            this.EmpNote5KryptonTextBox.Name = "EmpNote5KryptonTextBox";
            this.EmpNote5KryptonTextBox.Size = new System.Drawing.Size(240, 22);
            this.EmpNote5KryptonTextBox.TabIndex = 14;
            // 
            // EmpDate0Label
            // 
            this.EmpDate0Label.Location = new System.Drawing.Point(400, 18);
            this.EmpDate0Label.Name = "EmpDate0Label";
            this.EmpDate0Label.Values.Text = "Emp Date0:";
            // 
            // EmpDate0KryptonTextBox
            // 
            this.EmpDate0KryptonTextBox.Location = new System.Drawing.Point(530, 16);
            this.EmpDate0KryptonTextBox.Name = "EmpDate0KryptonTextBox";
            this.EmpDate0KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpDate0KryptonTextBox.TabIndex = 15;
            // 
            // EMPLink0
            // 
            this.EMPLink0.DateTextBox = this.EmpDate0KryptonTextBox;
            this.EMPLink0.LinkLabel = this.EmpDate0Label;
            this.EMPLink0.Location = new System.Drawing.Point(640, 16);
            this.EMPLink0.Name = "EMPLink0";
            this.EMPLink0.Size = new System.Drawing.Size(22, 22);
            this.EMPLink0.TabStop = false;
            // 
            // EmpPeriod0Label
            // 
            this.EmpPeriod0Label.Location = new System.Drawing.Point(400, 48);
            this.EmpPeriod0Label.Name = "EmpPeriod0Label";
            this.EmpPeriod0Label.Values.Text = "Emp Period0:";
            // 
            // EmpPeriod0KryptonTextBox
            // 
            this.EmpPeriod0KryptonTextBox.Location = new System.Drawing.Point(530, 46);
            this.EmpPeriod0KryptonTextBox.Name = "EmpPeriod0KryptonTextBox";
            this.EmpPeriod0KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpPeriod0KryptonTextBox.TabIndex = 16;
            // 
            // PeriodLink0
            // 
            this.PeriodLink0.PeriodTextBox = this.EmpPeriod0KryptonTextBox;
            this.PeriodLink0.LinkLabel = this.EmpPeriod0Label;
            this.PeriodLink0.Location = new System.Drawing.Point(640, 46);
            this.PeriodLink0.Name = "PeriodLink0";
            this.PeriodLink0.Size = new System.Drawing.Size(22, 22);
            this.PeriodLink0.TabStop = false;
            // 
            // EmpDate1Label
            // 
            this.EmpDate1Label.Location = new System.Drawing.Point(400, 78);
            this.EmpDate1Label.Name = "EmpDate1Label";
            this.EmpDate1Label.Values.Text = "Emp Date1:";
            // 
            // EmpDate1KryptonTextBox
            // 
            this.EmpDate1KryptonTextBox.Location = new System.Drawing.Point(530, 76);
            this.EmpDate1KryptonTextBox.Name = "EmpDate1KryptonTextBox";
            this.EmpDate1KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpDate1KryptonTextBox.TabIndex = 17;
            // 
            // EMPLink1
            // 
            this.EMPLink1.DateTextBox = this.EmpDate1KryptonTextBox;
            this.EMPLink1.LinkLabel = this.EmpDate1Label;
            this.EMPLink1.Location = new System.Drawing.Point(640, 76);
            this.EMPLink1.Name = "EMPLink1";
            this.EMPLink1.Size = new System.Drawing.Size(22, 22);
            this.EMPLink1.TabStop = false;
            // 
            // EmpPeriod1Label
            // 
            this.EmpPeriod1Label.Location = new System.Drawing.Point(400, 108);
            this.EmpPeriod1Label.Name = "EmpPeriod1Label";
            this.EmpPeriod1Label.Values.Text = "Emp Period1:";
            // 
            // EmpPeriod1KryptonTextBox
            // 
            this.EmpPeriod1KryptonTextBox.Location = new System.Drawing.Point(530, 106);
            this.EmpPeriod1KryptonTextBox.Name = "EmpPeriod1KryptonTextBox";
            this.EmpPeriod1KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpPeriod1KryptonTextBox.TabIndex = 18;
            // 
            // PeriodLink1
            // 
            this.PeriodLink1.PeriodTextBox = this.EmpPeriod1KryptonTextBox;
            this.PeriodLink1.LinkLabel = this.EmpPeriod1Label;
            this.PeriodLink1.Location = new System.Drawing.Point(640, 106);
            this.PeriodLink1.Name = "PeriodLink1";
            this.PeriodLink1.Size = new System.Drawing.Size(22, 22);
            this.PeriodLink1.TabStop = false;
            // 
            // EmpDate2Label
            // 
            this.EmpDate2Label.Location = new System.Drawing.Point(400, 138);
            this.EmpDate2Label.Name = "EmpDate2Label";
            this.EmpDate2Label.Values.Text = "Emp Date2:";
            // 
            // EmpDate2KryptonTextBox
            // 
            this.EmpDate2KryptonTextBox.Location = new System.Drawing.Point(530, 136);
            this.EmpDate2KryptonTextBox.Name = "EmpDate2KryptonTextBox";
            this.EmpDate2KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpDate2KryptonTextBox.TabIndex = 19;
            // 
            // EMPLink2
            // 
            this.EMPLink2.DateTextBox = this.EmpDate2KryptonTextBox;
            this.EMPLink2.LinkLabel = this.EmpDate2Label;
            this.EMPLink2.Location = new System.Drawing.Point(640, 136);
            this.EMPLink2.Name = "EMPLink2";
            this.EMPLink2.Size = new System.Drawing.Size(22, 22);
            this.EMPLink2.TabStop = false;
            // 
            // EmpPeriod2Label
            // 
            this.EmpPeriod2Label.Location = new System.Drawing.Point(400, 168);
            this.EmpPeriod2Label.Name = "EmpPeriod2Label";
            this.EmpPeriod2Label.Values.Text = "Emp Period2:";
            // 
            // EmpPeriod2KryptonTextBox
            // 
            this.EmpPeriod2KryptonTextBox.Location = new System.Drawing.Point(530, 166);
            this.EmpPeriod2KryptonTextBox.Name = "EmpPeriod2KryptonTextBox";
            this.EmpPeriod2KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpPeriod2KryptonTextBox.TabIndex = 20;
            // 
            // PeriodLink2
            // 
            this.PeriodLink2.PeriodTextBox = this.EmpPeriod2KryptonTextBox;
            this.PeriodLink2.LinkLabel = this.EmpPeriod2Label;
            this.PeriodLink2.Location = new System.Drawing.Point(640, 166);
            this.PeriodLink2.Name = "PeriodLink2";
            this.PeriodLink2.Size = new System.Drawing.Size(22, 22);
            this.PeriodLink2.TabStop = false;
            // 
            // EmpDate3Label
            // 
            this.EmpDate3Label.Location = new System.Drawing.Point(400, 198);
            this.EmpDate3Label.Name = "EmpDate3Label";
            this.EmpDate3Label.Values.Text = "Emp Date3:";
            // 
            // EmpDate3KryptonTextBox
            // 
            this.EmpDate3KryptonTextBox.Location = new System.Drawing.Point(530, 196);
            this.EmpDate3KryptonTextBox.Name = "EmpDate3KryptonTextBox";
            this.EmpDate3KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpDate3KryptonTextBox.TabIndex = 21;
            // 
            // EMPLink3
            // 
            this.EMPLink3.DateTextBox = this.EmpDate3KryptonTextBox;
            this.EMPLink3.LinkLabel = this.EmpDate3Label;
            this.EMPLink3.Location = new System.Drawing.Point(640, 196);
            this.EMPLink3.Name = "EMPLink3";
            this.EMPLink3.Size = new System.Drawing.Size(22, 22);
            this.EMPLink3.TabStop = false;
            // 
            // EmpPeriod3Label
            // 
            this.EmpPeriod3Label.Location = new System.Drawing.Point(400, 228);
            this.EmpPeriod3Label.Name = "EmpPeriod3Label";
            this.EmpPeriod3Label.Values.Text = "Emp Period3:";
            // 
            // EmpPeriod3KryptonTextBox
            // 
            this.EmpPeriod3KryptonTextBox.Location = new System.Drawing.Point(530, 226);
            this.EmpPeriod3KryptonTextBox.Name = "EmpPeriod3KryptonTextBox";
            this.EmpPeriod3KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpPeriod3KryptonTextBox.TabIndex = 22;
            // 
            // PeriodLink3
            // 
            this.PeriodLink3.PeriodTextBox = this.EmpPeriod3KryptonTextBox;
            this.PeriodLink3.LinkLabel = this.EmpPeriod3Label;
            this.PeriodLink3.Location = new System.Drawing.Point(640, 226);
            this.PeriodLink3.Name = "PeriodLink3";
            this.PeriodLink3.Size = new System.Drawing.Size(22, 22);
            this.PeriodLink3.TabStop = false;
            // 
            // EmpDate4Label
            // 
            this.EmpDate4Label.Location = new System.Drawing.Point(400, 258);
            this.EmpDate4Label.Name = "EmpDate4Label";
            this.EmpDate4Label.Values.Text = "Emp Date4:";
            // 
            // EmpDate4KryptonTextBox
            // 
            this.EmpDate4KryptonTextBox.Location = new System.Drawing.Point(530, 256);
            this.EmpDate4KryptonTextBox.Name = "EmpDate4KryptonTextBox";
            this.EmpDate4KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpDate4KryptonTextBox.TabIndex = 23;
            // 
            // EMPLink4
            // 
            this.EMPLink4.DateTextBox = this.EmpDate4KryptonTextBox;
            this.EMPLink4.LinkLabel = this.EmpDate4Label;
            this.EMPLink4.Location = new System.Drawing.Point(640, 256);
            this.EMPLink4.Name = "EMPLink4";
            this.EMPLink4.Size = new System.Drawing.Size(22, 22);
            this.EMPLink4.TabStop = false;
            // 
            // EmpPeriod4Label
            // 
            this.EmpPeriod4Label.Location = new System.Drawing.Point(400, 288);
            this.EmpPeriod4Label.Name = "EmpPeriod4Label";
            this.EmpPeriod4Label.Values.Text = "Emp Period4:";
            // 
            // EmpPeriod4KryptonTextBox
            // 
            this.EmpPeriod4KryptonTextBox.Location = new System.Drawing.Point(530, 286);
            this.EmpPeriod4KryptonTextBox.Name = "EmpPeriod4KryptonTextBox";
            this.EmpPeriod4KryptonTextBox.Size = new System.Drawing.Size(110, 22);
            this.EmpPeriod4KryptonTextBox.TabIndex = 24;
            // 
            // PeriodLink4
            // 
            this.PeriodLink4.PeriodTextBox = this.EmpPeriod4KryptonTextBox;
            this.PeriodLink4.LinkLabel = this.EmpPeriod4Label;
            this.PeriodLink4.Location = new System.Drawing.Point(640, 286);
            this.PeriodLink4.Name = "PeriodLink4";
            this.PeriodLink4.Size = new System.Drawing.Size(22, 22);
            this.PeriodLink4.TabStop = false;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(576, 0);
            // 
            // btnOKAndClose
            // 
            this.btnOKAndClose.Location = new System.Drawing.Point(671, 0);
            // 
            // EMPUI
            // 
            this.Name = "EMPUI";
            this.Size = new System.Drawing.Size(768, 420);
            this.Load += new System.EventHandler(this.EMPUI_Load);
            this.WP.ResumeLayout(false);
            this.WP.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc0Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc0KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc1Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc1KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc2Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc2KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc3Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc3KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc4Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc4KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc5Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc5KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc6Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc6KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc7Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc7KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc8Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc8KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDesc9Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDesc9KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpNote1Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpNote1KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpNote2Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpNote2KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpNote3Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpNote3KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpNote4Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpNote4KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpNote5Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpNote5KryptonTextBox;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDate0Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDate0KryptonTextBox;
        internal velvatix.UI.CalendarLink EMPLink0;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpPeriod0Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpPeriod0KryptonTextBox;
        internal velvatix.UI.PeriodLink PeriodLink0;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDate1Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDate1KryptonTextBox;
        internal velvatix.UI.CalendarLink EMPLink1;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpPeriod1Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpPeriod1KryptonTextBox;
        internal velvatix.UI.PeriodLink PeriodLink1;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDate2Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDate2KryptonTextBox;
        internal velvatix.UI.CalendarLink EMPLink2;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpPeriod2Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpPeriod2KryptonTextBox;
        internal velvatix.UI.PeriodLink PeriodLink2;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDate3Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDate3KryptonTextBox;
        internal velvatix.UI.CalendarLink EMPLink3;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpPeriod3Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpPeriod3KryptonTextBox;
        internal velvatix.UI.PeriodLink PeriodLink3;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpDate4Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpDate4KryptonTextBox;
        internal velvatix.UI.CalendarLink EMPLink4;
        internal ComponentFactory.Krypton.Toolkit.KryptonLabel EmpPeriod4Label;
        internal ComponentFactory.Krypton.Toolkit.KryptonTextBox EmpPeriod4KryptonTextBox;
        internal velvatix.UI.PeriodLink PeriodLink4;
    }
}
