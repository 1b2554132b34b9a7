namespace TorvoZo.Windows.Forms
{
  partial class DateTimePickerPad
  {
    /// <summary> 
    /// Erforderliche Designervariable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    #region Vom Komponenten-Designer generierter Code

    /// <summary> 
    /// Erforderliche Methode für die Designerunterstützung. 
    /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden. 
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DateTimePickerPad));
      this.buttonDay01 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonSecond = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay02 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonMinute = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay03 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonHour = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay04 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay05 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay06 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay42 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay41 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay40 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay39 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay38 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.labelSunday = new System.Windows.Forms.Label();
      this.labelSaturday = new System.Windows.Forms.Label();
      this.labelFriday = new System.Windows.Forms.Label();
      this.labelThursday = new System.Windows.Forms.Label();
      this.labelWednesday = new System.Windows.Forms.Label();
      this.labelTuesday = new System.Windows.Forms.Label();
      this.labelMonday = new System.Windows.Forms.Label();
      this.buttonToday = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay37 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay36 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay35 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay34 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay33 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay32 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay31 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay30 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay29 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay28 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay27 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay26 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay25 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay24 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay23 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay22 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay21 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay20 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay19 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay18 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay17 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay16 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay15 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay14 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay13 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay12 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay11 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay10 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay09 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay08 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay07 = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonNextMonth = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonYear = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonMonth = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonPreviousMonth = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonDay = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.timerClick = new System.Windows.Forms.Timer(this.components);
      this.SuspendLayout();
      // 
      // buttonDay01
      // 
      this.buttonDay01.AutoCloseDropDown = true;
      this.buttonDay01.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay01, "buttonDay01");
      this.buttonDay01.ForeColor = System.Drawing.Color.Black;
      this.buttonDay01.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay01.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay01.Name = "buttonDay01";
      this.buttonDay01.UseVisualStyleBackColor = false;
      // 
      // buttonSecond
      // 
      this.buttonSecond.AutoCloseDropDown = true;
      this.buttonSecond.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonSecond, "buttonSecond");
      this.buttonSecond.ForeColor = System.Drawing.Color.Black;
      this.buttonSecond.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonSecond.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonSecond.Name = "buttonSecond";
      this.buttonSecond.UseVisualStyleBackColor = false;
      // 
      // buttonDay02
      // 
      this.buttonDay02.AutoCloseDropDown = true;
      this.buttonDay02.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay02, "buttonDay02");
      this.buttonDay02.ForeColor = System.Drawing.Color.Black;
      this.buttonDay02.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay02.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay02.Name = "buttonDay02";
      this.buttonDay02.UseVisualStyleBackColor = false;
      // 
      // buttonMinute
      // 
      this.buttonMinute.AutoCloseDropDown = true;
      this.buttonMinute.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonMinute, "buttonMinute");
      this.buttonMinute.ForeColor = System.Drawing.Color.Black;
      this.buttonMinute.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonMinute.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonMinute.Name = "buttonMinute";
      this.buttonMinute.UseVisualStyleBackColor = false;
      // 
      // buttonDay03
      // 
      this.buttonDay03.AutoCloseDropDown = true;
      this.buttonDay03.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay03, "buttonDay03");
      this.buttonDay03.ForeColor = System.Drawing.Color.Black;
      this.buttonDay03.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay03.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay03.Name = "buttonDay03";
      this.buttonDay03.UseVisualStyleBackColor = false;
      // 
      // buttonHour
      // 
      this.buttonHour.AutoCloseDropDown = true;
      this.buttonHour.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonHour, "buttonHour");
      this.buttonHour.ForeColor = System.Drawing.Color.Black;
      this.buttonHour.MaximumSize = new System.Drawing.Size(96, 48);
      this.buttonHour.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonHour.Name = "buttonHour";
      this.buttonHour.UseVisualStyleBackColor = false;
      // 
      // buttonDay04
      // 
      this.buttonDay04.AutoCloseDropDown = true;
      this.buttonDay04.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay04, "buttonDay04");
      this.buttonDay04.ForeColor = System.Drawing.Color.Black;
      this.buttonDay04.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay04.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay04.Name = "buttonDay04";
      this.buttonDay04.UseVisualStyleBackColor = false;
      // 
      // buttonDay05
      // 
      this.buttonDay05.AutoCloseDropDown = true;
      this.buttonDay05.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay05, "buttonDay05");
      this.buttonDay05.ForeColor = System.Drawing.Color.Black;
      this.buttonDay05.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay05.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay05.Name = "buttonDay05";
      this.buttonDay05.UseVisualStyleBackColor = false;
      // 
      // buttonDay06
      // 
      this.buttonDay06.AutoCloseDropDown = true;
      this.buttonDay06.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay06, "buttonDay06");
      this.buttonDay06.ForeColor = System.Drawing.Color.Black;
      this.buttonDay06.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay06.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay06.Name = "buttonDay06";
      this.buttonDay06.UseVisualStyleBackColor = false;
      // 
      // buttonDay42
      // 
      this.buttonDay42.AutoCloseDropDown = true;
      this.buttonDay42.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay42, "buttonDay42");
      this.buttonDay42.ForeColor = System.Drawing.Color.Black;
      this.buttonDay42.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay42.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay42.Name = "buttonDay42";
      this.buttonDay42.UseVisualStyleBackColor = false;
      // 
      // buttonDay41
      // 
      this.buttonDay41.AutoCloseDropDown = true;
      this.buttonDay41.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay41, "buttonDay41");
      this.buttonDay41.ForeColor = System.Drawing.Color.Black;
      this.buttonDay41.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay41.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay41.Name = "buttonDay41";
      this.buttonDay41.UseVisualStyleBackColor = false;
      // 
      // buttonDay40
      // 
      this.buttonDay40.AutoCloseDropDown = true;
      this.buttonDay40.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay40, "buttonDay40");
      this.buttonDay40.ForeColor = System.Drawing.Color.Black;
      this.buttonDay40.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay40.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay40.Name = "buttonDay40";
      this.buttonDay40.UseVisualStyleBackColor = false;
      // 
      // buttonDay39
      // 
      this.buttonDay39.AutoCloseDropDown = true;
      this.buttonDay39.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay39, "buttonDay39");
      this.buttonDay39.ForeColor = System.Drawing.Color.Black;
      this.buttonDay39.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay39.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay39.Name = "buttonDay39";
      this.buttonDay39.UseVisualStyleBackColor = false;
      // 
      // buttonDay38
      // 
      this.buttonDay38.AutoCloseDropDown = true;
      this.buttonDay38.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay38, "buttonDay38");
      this.buttonDay38.ForeColor = System.Drawing.Color.Black;
      this.buttonDay38.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay38.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay38.Name = "buttonDay38";
      this.buttonDay38.UseVisualStyleBackColor = false;
      // 
      // labelSunday
      // 
      resources.ApplyResources(this.labelSunday, "labelSunday");
      this.labelSunday.ForeColor = System.Drawing.Color.Black;
      this.labelSunday.Name = "labelSunday";
      this.labelSunday.Tag = "Sunday";
      // 
      // labelSaturday
      // 
      resources.ApplyResources(this.labelSaturday, "labelSaturday");
      this.labelSaturday.Name = "labelSaturday";
      this.labelSaturday.Tag = "Saturday";
      // 
      // labelFriday
      // 
      resources.ApplyResources(this.labelFriday, "labelFriday");
      this.labelFriday.Name = "labelFriday";
      this.labelFriday.Tag = "Friday";
      // 
      // labelThursday
      // 
      resources.ApplyResources(this.labelThursday, "labelThursday");
      this.labelThursday.Name = "labelThursday";
      this.labelThursday.Tag = "Thursday";
      // 
      // labelWednesday
      // 
      resources.ApplyResources(this.labelWednesday, "labelWednesday");
      this.labelWednesday.Name = "labelWednesday";
      this.labelWednesday.Tag = "Wednesday";
      // 
      // labelTuesday
      // 
      resources.ApplyResources(this.labelTuesday, "labelTuesday");
      this.labelTuesday.Name = "labelTuesday";
      this.labelTuesday.Tag = "Tuesday";
      // 
      // labelMonday
      // 
      resources.ApplyResources(this.labelMonday, "labelMonday");
      this.labelMonday.Name = "labelMonday";
      this.labelMonday.Tag = "Monday";
      // 
      // buttonToday
      // 
      this.buttonToday.AutoCloseDropDown = true;
      this.buttonToday.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonToday, "buttonToday");
      this.buttonToday.ForeColor = System.Drawing.Color.ForestGreen;
      this.buttonToday.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonToday.Name = "buttonToday";
      this.buttonToday.UseVisualStyleBackColor = false;
      // 
      // buttonDay37
      // 
      this.buttonDay37.AutoCloseDropDown = true;
      this.buttonDay37.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay37, "buttonDay37");
      this.buttonDay37.ForeColor = System.Drawing.Color.Black;
      this.buttonDay37.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay37.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay37.Name = "buttonDay37";
      this.buttonDay37.UseVisualStyleBackColor = false;
      // 
      // buttonDay36
      // 
      this.buttonDay36.AutoCloseDropDown = true;
      this.buttonDay36.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay36, "buttonDay36");
      this.buttonDay36.ForeColor = System.Drawing.Color.Black;
      this.buttonDay36.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay36.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay36.Name = "buttonDay36";
      this.buttonDay36.UseVisualStyleBackColor = false;
      // 
      // buttonDay35
      // 
      this.buttonDay35.AutoCloseDropDown = true;
      this.buttonDay35.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay35, "buttonDay35");
      this.buttonDay35.ForeColor = System.Drawing.Color.Black;
      this.buttonDay35.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay35.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay35.Name = "buttonDay35";
      this.buttonDay35.UseVisualStyleBackColor = false;
      // 
      // buttonDay34
      // 
      this.buttonDay34.AutoCloseDropDown = true;
      this.buttonDay34.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay34, "buttonDay34");
      this.buttonDay34.ForeColor = System.Drawing.Color.Black;
      this.buttonDay34.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay34.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay34.Name = "buttonDay34";
      this.buttonDay34.UseVisualStyleBackColor = false;
      // 
      // buttonDay33
      // 
      this.buttonDay33.AutoCloseDropDown = true;
      this.buttonDay33.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay33, "buttonDay33");
      this.buttonDay33.ForeColor = System.Drawing.Color.Black;
      this.buttonDay33.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay33.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay33.Name = "buttonDay33";
      this.buttonDay33.UseVisualStyleBackColor = false;
      // 
      // buttonDay32
      // 
      this.buttonDay32.AutoCloseDropDown = true;
      this.buttonDay32.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay32, "buttonDay32");
      this.buttonDay32.ForeColor = System.Drawing.Color.Black;
      this.buttonDay32.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay32.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay32.Name = "buttonDay32";
      this.buttonDay32.UseVisualStyleBackColor = false;
      // 
      // buttonDay31
      // 
      this.buttonDay31.AutoCloseDropDown = true;
      this.buttonDay31.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay31, "buttonDay31");
      this.buttonDay31.ForeColor = System.Drawing.Color.Black;
      this.buttonDay31.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay31.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay31.Name = "buttonDay31";
      this.buttonDay31.UseVisualStyleBackColor = false;
      // 
      // buttonDay30
      // 
      this.buttonDay30.AutoCloseDropDown = true;
      this.buttonDay30.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay30, "buttonDay30");
      this.buttonDay30.ForeColor = System.Drawing.Color.Black;
      this.buttonDay30.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay30.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay30.Name = "buttonDay30";
      this.buttonDay30.UseVisualStyleBackColor = false;
      // 
      // buttonDay29
      // 
      this.buttonDay29.AutoCloseDropDown = true;
      this.buttonDay29.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay29, "buttonDay29");
      this.buttonDay29.ForeColor = System.Drawing.Color.Black;
      this.buttonDay29.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay29.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay29.Name = "buttonDay29";
      this.buttonDay29.UseVisualStyleBackColor = false;
      // 
      // buttonDay28
      // 
      this.buttonDay28.AutoCloseDropDown = true;
      this.buttonDay28.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay28, "buttonDay28");
      this.buttonDay28.ForeColor = System.Drawing.Color.Black;
      this.buttonDay28.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay28.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay28.Name = "buttonDay28";
      this.buttonDay28.UseVisualStyleBackColor = false;
      // 
      // buttonDay27
      // 
      this.buttonDay27.AutoCloseDropDown = true;
      this.buttonDay27.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay27, "buttonDay27");
      this.buttonDay27.ForeColor = System.Drawing.Color.Black;
      this.buttonDay27.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay27.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay27.Name = "buttonDay27";
      this.buttonDay27.UseVisualStyleBackColor = false;
      // 
      // buttonDay26
      // 
      this.buttonDay26.AutoCloseDropDown = true;
      this.buttonDay26.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay26, "buttonDay26");
      this.buttonDay26.ForeColor = System.Drawing.Color.Black;
      this.buttonDay26.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay26.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay26.Name = "buttonDay26";
      this.buttonDay26.UseVisualStyleBackColor = false;
      // 
      // buttonDay25
      // 
      this.buttonDay25.AutoCloseDropDown = true;
      this.buttonDay25.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay25, "buttonDay25");
      this.buttonDay25.ForeColor = System.Drawing.Color.Black;
      this.buttonDay25.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay25.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay25.Name = "buttonDay25";
      this.buttonDay25.UseVisualStyleBackColor = false;
      // 
      // buttonDay24
      // 
      this.buttonDay24.AutoCloseDropDown = true;
      this.buttonDay24.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay24, "buttonDay24");
      this.buttonDay24.ForeColor = System.Drawing.Color.Black;
      this.buttonDay24.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay24.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay24.Name = "buttonDay24";
      this.buttonDay24.UseVisualStyleBackColor = false;
      // 
      // buttonDay23
      // 
      this.buttonDay23.AutoCloseDropDown = true;
      this.buttonDay23.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay23, "buttonDay23");
      this.buttonDay23.ForeColor = System.Drawing.Color.Black;
      this.buttonDay23.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay23.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay23.Name = "buttonDay23";
      this.buttonDay23.UseVisualStyleBackColor = false;
      // 
      // buttonDay22
      // 
      this.buttonDay22.AutoCloseDropDown = true;
      this.buttonDay22.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay22, "buttonDay22");
      this.buttonDay22.ForeColor = System.Drawing.Color.Black;
      this.buttonDay22.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay22.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay22.Name = "buttonDay22";
      this.buttonDay22.UseVisualStyleBackColor = false;
      // 
      // buttonDay21
      // 
      this.buttonDay21.AutoCloseDropDown = true;
      this.buttonDay21.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay21, "buttonDay21");
      this.buttonDay21.ForeColor = System.Drawing.Color.Black;
      this.buttonDay21.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay21.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay21.Name = "buttonDay21";
      this.buttonDay21.UseVisualStyleBackColor = false;
      // 
      // buttonDay20
      // 
      this.buttonDay20.AutoCloseDropDown = true;
      this.buttonDay20.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay20, "buttonDay20");
      this.buttonDay20.ForeColor = System.Drawing.Color.Black;
      this.buttonDay20.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay20.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay20.Name = "buttonDay20";
      this.buttonDay20.UseVisualStyleBackColor = false;
      // 
      // buttonDay19
      // 
      this.buttonDay19.AutoCloseDropDown = true;
      this.buttonDay19.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay19, "buttonDay19");
      this.buttonDay19.ForeColor = System.Drawing.Color.Black;
      this.buttonDay19.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay19.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay19.Name = "buttonDay19";
      this.buttonDay19.UseVisualStyleBackColor = false;
      // 
      // buttonDay18
      // 
      this.buttonDay18.AutoCloseDropDown = true;
      this.buttonDay18.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay18, "buttonDay18");
      this.buttonDay18.ForeColor = System.Drawing.Color.Black;
      this.buttonDay18.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay18.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay18.Name = "buttonDay18";
      this.buttonDay18.UseVisualStyleBackColor = false;
      // 
      // buttonDay17
      // 
      this.buttonDay17.AutoCloseDropDown = true;
      this.buttonDay17.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay17, "buttonDay17");
      this.buttonDay17.ForeColor = System.Drawing.Color.Black;
      this.buttonDay17.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay17.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay17.Name = "buttonDay17";
      this.buttonDay17.UseVisualStyleBackColor = false;
      // 
      // buttonDay16
      // 
      this.buttonDay16.AutoCloseDropDown = true;
      this.buttonDay16.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay16, "buttonDay16");
      this.buttonDay16.ForeColor = System.Drawing.Color.Black;
      this.buttonDay16.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay16.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay16.Name = "buttonDay16";
      this.buttonDay16.UseVisualStyleBackColor = false;
      // 
      // buttonDay15
      // 
      this.buttonDay15.AutoCloseDropDown = true;
      this.buttonDay15.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay15, "buttonDay15");
      this.buttonDay15.ForeColor = System.Drawing.Color.Black;
      this.buttonDay15.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay15.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay15.Name = "buttonDay15";
      this.buttonDay15.UseVisualStyleBackColor = false;
      // 
      // buttonDay14
      // 
      this.buttonDay14.AutoCloseDropDown = true;
      this.buttonDay14.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay14, "buttonDay14");
      this.buttonDay14.ForeColor = System.Drawing.Color.Black;
      this.buttonDay14.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay14.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay14.Name = "buttonDay14";
      this.buttonDay14.UseVisualStyleBackColor = false;
      // 
      // buttonDay13
      // 
      this.buttonDay13.AutoCloseDropDown = true;
      this.buttonDay13.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay13, "buttonDay13");
      this.buttonDay13.ForeColor = System.Drawing.Color.Black;
      this.buttonDay13.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay13.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay13.Name = "buttonDay13";
      this.buttonDay13.UseVisualStyleBackColor = false;
      // 
      // buttonDay12
      // 
      this.buttonDay12.AutoCloseDropDown = true;
      this.buttonDay12.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay12, "buttonDay12");
      this.buttonDay12.ForeColor = System.Drawing.Color.Black;
      this.buttonDay12.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay12.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay12.Name = "buttonDay12";
      this.buttonDay12.UseVisualStyleBackColor = false;
      // 
      // buttonDay11
      // 
      this.buttonDay11.AutoCloseDropDown = true;
      this.buttonDay11.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay11, "buttonDay11");
      this.buttonDay11.ForeColor = System.Drawing.Color.Black;
      this.buttonDay11.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay11.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay11.Name = "buttonDay11";
      this.buttonDay11.UseVisualStyleBackColor = false;
      // 
      // buttonDay10
      // 
      this.buttonDay10.AutoCloseDropDown = true;
      this.buttonDay10.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay10, "buttonDay10");
      this.buttonDay10.ForeColor = System.Drawing.Color.Black;
      this.buttonDay10.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay10.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay10.Name = "buttonDay10";
      this.buttonDay10.UseVisualStyleBackColor = false;
      // 
      // buttonDay09
      // 
      this.buttonDay09.AutoCloseDropDown = true;
      this.buttonDay09.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay09, "buttonDay09");
      this.buttonDay09.ForeColor = System.Drawing.Color.Black;
      this.buttonDay09.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay09.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay09.Name = "buttonDay09";
      this.buttonDay09.UseVisualStyleBackColor = false;
      // 
      // buttonDay08
      // 
      this.buttonDay08.AutoCloseDropDown = true;
      this.buttonDay08.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay08, "buttonDay08");
      this.buttonDay08.ForeColor = System.Drawing.Color.Black;
      this.buttonDay08.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay08.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay08.Name = "buttonDay08";
      this.buttonDay08.UseVisualStyleBackColor = false;
      // 
      // buttonDay07
      // 
      this.buttonDay07.AutoCloseDropDown = true;
      this.buttonDay07.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay07, "buttonDay07");
      this.buttonDay07.ForeColor = System.Drawing.Color.Black;
      this.buttonDay07.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay07.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay07.Name = "buttonDay07";
      this.buttonDay07.UseVisualStyleBackColor = false;
      // 
      // buttonNextMonth
      // 
      this.buttonNextMonth.AutoCloseDropDown = true;
      this.buttonNextMonth.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      this.buttonNextMonth.ForeColor = System.Drawing.Color.Black;
      resources.ApplyResources(this.buttonNextMonth, "buttonNextMonth");
      this.buttonNextMonth.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonNextMonth.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonNextMonth.Name = "buttonNextMonth";
      this.buttonNextMonth.UseVisualStyleBackColor = false;
      // 
      // buttonYear
      // 
      this.buttonYear.AutoCloseDropDown = true;
      this.buttonYear.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonYear, "buttonYear");
      this.buttonYear.ForeColor = System.Drawing.Color.Black;
      this.buttonYear.MaximumSize = new System.Drawing.Size(96, 48);
      this.buttonYear.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonYear.Name = "buttonYear";
      this.buttonYear.UseVisualStyleBackColor = false;
      // 
      // buttonMonth
      // 
      this.buttonMonth.AutoCloseDropDown = true;
      this.buttonMonth.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonMonth, "buttonMonth");
      this.buttonMonth.ForeColor = System.Drawing.Color.Black;
      this.buttonMonth.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonMonth.Name = "buttonMonth";
      this.buttonMonth.UseVisualStyleBackColor = false;
      // 
      // buttonPreviousMonth
      // 
      this.buttonPreviousMonth.AutoCloseDropDown = true;
      this.buttonPreviousMonth.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      this.buttonPreviousMonth.ForeColor = System.Drawing.Color.Black;
      resources.ApplyResources(this.buttonPreviousMonth, "buttonPreviousMonth");
      this.buttonPreviousMonth.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonPreviousMonth.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonPreviousMonth.Name = "buttonPreviousMonth";
      this.buttonPreviousMonth.UseVisualStyleBackColor = false;
      // 
      // buttonDay
      // 
      this.buttonDay.AutoCloseDropDown = true;
      this.buttonDay.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      resources.ApplyResources(this.buttonDay, "buttonDay");
      this.buttonDay.ForeColor = System.Drawing.Color.Black;
      this.buttonDay.MaximumSize = new System.Drawing.Size(48, 48);
      this.buttonDay.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonDay.Name = "buttonDay";
      this.buttonDay.UseVisualStyleBackColor = false;
      // 
      // timerClick
      // 
      this.timerClick.Interval = 300;
      // 
      // DateTimePickerPad
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.Controls.Add(this.buttonDay);
      this.Controls.Add(this.buttonDay01);
      this.Controls.Add(this.buttonSecond);
      this.Controls.Add(this.buttonDay02);
      this.Controls.Add(this.buttonMinute);
      this.Controls.Add(this.buttonDay03);
      this.Controls.Add(this.buttonHour);
      this.Controls.Add(this.buttonDay04);
      this.Controls.Add(this.buttonDay05);
      this.Controls.Add(this.buttonDay06);
      this.Controls.Add(this.buttonDay42);
      this.Controls.Add(this.buttonDay41);
      this.Controls.Add(this.buttonDay40);
      this.Controls.Add(this.buttonDay39);
      this.Controls.Add(this.buttonDay38);
      this.Controls.Add(this.labelSunday);
      this.Controls.Add(this.labelSaturday);
      this.Controls.Add(this.labelFriday);
      this.Controls.Add(this.labelThursday);
      this.Controls.Add(this.labelWednesday);
      this.Controls.Add(this.labelTuesday);
      this.Controls.Add(this.labelMonday);
      this.Controls.Add(this.buttonToday);
      this.Controls.Add(this.buttonDay37);
      this.Controls.Add(this.buttonDay36);
      this.Controls.Add(this.buttonDay35);
      this.Controls.Add(this.buttonDay34);
      this.Controls.Add(this.buttonDay33);
      this.Controls.Add(this.buttonDay32);
      this.Controls.Add(this.buttonDay31);
      this.Controls.Add(this.buttonDay30);
      this.Controls.Add(this.buttonDay29);
      this.Controls.Add(this.buttonDay28);
      this.Controls.Add(this.buttonDay27);
      this.Controls.Add(this.buttonDay26);
      this.Controls.Add(this.buttonDay25);
      this.Controls.Add(this.buttonDay24);
      this.Controls.Add(this.buttonDay23);
      this.Controls.Add(this.buttonDay22);
      this.Controls.Add(this.buttonDay21);
      this.Controls.Add(this.buttonDay20);
      this.Controls.Add(this.buttonDay19);
      this.Controls.Add(this.buttonDay18);
      this.Controls.Add(this.buttonDay17);
      this.Controls.Add(this.buttonDay16);
      this.Controls.Add(this.buttonDay15);
      this.Controls.Add(this.buttonDay14);
      this.Controls.Add(this.buttonDay13);
      this.Controls.Add(this.buttonDay12);
      this.Controls.Add(this.buttonDay11);
      this.Controls.Add(this.buttonDay10);
      this.Controls.Add(this.buttonDay09);
      this.Controls.Add(this.buttonDay08);
      this.Controls.Add(this.buttonDay07);
      this.Controls.Add(this.buttonNextMonth);
      this.Controls.Add(this.buttonYear);
      this.Controls.Add(this.buttonMonth);
      this.Controls.Add(this.buttonPreviousMonth);
      this.Name = "DateTimePickerPad";
      this.ResumeLayout(false);

    }

    #endregion

    private NoActivationActionButton buttonDay01;
    private NoActivationActionButton buttonSecond;
    private NoActivationActionButton buttonDay02;
    private NoActivationActionButton buttonMinute;
    private NoActivationActionButton buttonDay03;
    private NoActivationActionButton buttonHour;
    private NoActivationActionButton buttonDay04;
    private NoActivationActionButton buttonDay05;
    private NoActivationActionButton buttonDay06;
    private NoActivationActionButton buttonDay42;
    private NoActivationActionButton buttonDay41;
    private NoActivationActionButton buttonDay40;
    private NoActivationActionButton buttonDay39;
    private NoActivationActionButton buttonDay38;
    private System.Windows.Forms.Label labelSunday;
    private System.Windows.Forms.Label labelSaturday;
    private System.Windows.Forms.Label labelFriday;
    private System.Windows.Forms.Label labelThursday;
    private System.Windows.Forms.Label labelWednesday;
    private System.Windows.Forms.Label labelTuesday;
    private System.Windows.Forms.Label labelMonday;
    private NoActivationActionButton buttonToday;
    private NoActivationActionButton buttonDay37;
    private NoActivationActionButton buttonDay36;
    private NoActivationActionButton buttonDay35;
    private NoActivationActionButton buttonDay34;
    private NoActivationActionButton buttonDay33;
    private NoActivationActionButton buttonDay32;
    private NoActivationActionButton buttonDay31;
    private NoActivationActionButton buttonDay30;
    private NoActivationActionButton buttonDay29;
    private NoActivationActionButton buttonDay28;
    private NoActivationActionButton buttonDay27;
    private NoActivationActionButton buttonDay26;
    private NoActivationActionButton buttonDay25;
    private NoActivationActionButton buttonDay24;
    private NoActivationActionButton buttonDay23;
    private NoActivationActionButton buttonDay22;
    private NoActivationActionButton buttonDay21;
    private NoActivationActionButton buttonDay20;
    private NoActivationActionButton buttonDay19;
    private NoActivationActionButton buttonDay18;
    private NoActivationActionButton buttonDay17;
    private NoActivationActionButton buttonDay16;
    private NoActivationActionButton buttonDay15;
    private NoActivationActionButton buttonDay14;
    private NoActivationActionButton buttonDay13;
    private NoActivationActionButton buttonDay12;
    private NoActivationActionButton buttonDay11;
    private NoActivationActionButton buttonDay10;
    private NoActivationActionButton buttonDay09;
    private NoActivationActionButton buttonDay08;
    private NoActivationActionButton buttonDay07;
    private NoActivationActionButton buttonNextMonth;
    private NoActivationActionButton buttonYear;
    private NoActivationActionButton buttonMonth;
    private NoActivationActionButton buttonPreviousMonth;
    private NoActivationActionButton buttonDay;
    private System.Windows.Forms.Timer timerClick;

  }
}
