namespace Zavpit
{
  partial class frmReport
  {
    /// <summary>
    /// Требуется переменная конструктора.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    System.Windows.Forms.GroupBox groupBoxReport;
    System.Windows.Forms.ToolStrip toolStripGang;
    System.Windows.Forms.ToolStripComboBox ComboBoxGangs;
    System.Windows.Forms.ToolStripLabel toolStripLabelGang;
    public Microsoft.Reporting.WinForms.ReportViewer Report;
    private System.Windows.Forms.ToolStripButton toolStripButtonExportToWord;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
    private System.Windows.Forms.BindingSource tblPrintListBindingSource;
    private System.Windows.Forms.ToolStripProgressBar ProgressBar;
    /// <summary>
    /// Освободить все используемые ресурсы.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Код, автоматически созданный конструктором форм Windows

    /// <summary>
    /// Обязательный метод для поддержки конструктора - не изменяйте
    /// содержимое данного метода при помощи редактора кода.
    /// </summary>
    private void InitializeComponent()
    {
      components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmReport));
      this.groupBoxReport = new System.Windows.Forms.GroupBox();
      this.Report = new Microsoft.Reporting.WinForms.ReportViewer();
      this.toolStripGang = new System.Windows.Forms.ToolStrip();
      this.toolStripLabelGang = new System.Windows.Forms.ToolStripLabel();
      this.ComboBoxGangs = new System.Windows.Forms.ToolStripComboBox();
      this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
      this.toolStripButtonExportToWord = new System.Windows.Forms.ToolStripButton();
      this.ProgressBar = new System.Windows.Forms.ToolStripProgressBar();
      this.tblPrintListBindingSource = new System.Windows.Forms.BindingSource(this.components);
      ((System.ComponentModel.ISupportInitialize)(this.bindingSourceData)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bindingSourceReports)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).BeginInit();
      this.groupBoxReport.SuspendLayout();
      this.toolStripGang.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.tblPrintListBindingSource)).BeginInit();
      this.SuspendLayout();
      // 
      // pictureBoxIcon
      // 
      this.pictureBoxIcon.Font = new System.Drawing.Font("Comic Sans MS", 8.25F);
      this.pictureBoxIcon.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(97)))), ((int)(((byte)(67)))), ((int)(((byte)(10)))));
      this.pictureBoxIcon.Location = new System.Drawing.Point(809, 1);
      this.pictureBoxIcon.Margin = new System.Windows.Forms.Padding(5, 6, 5, 6);
      this.pictureBoxIcon.MaximumSize = new System.Drawing.Size(28, 27);
      this.pictureBoxIcon.MinimumSize = new System.Drawing.Size(28, 27);
      this.pictureBoxIcon.Size = new System.Drawing.Size(28, 27);
      // 
      // groupBoxReport
      // 
      this.groupBoxReport.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                  | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.groupBoxReport.BackColor = System.Drawing.Color.Transparent;
      this.groupBoxReport.Controls.Add(this.Report);
      this.groupBoxReport.Font = new System.Drawing.Font("Comic Sans MS", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
      this.groupBoxReport.Location = new System.Drawing.Point(0, 28);
      this.groupBoxReport.Margin = new System.Windows.Forms.Padding(4);
      this.groupBoxReport.Name = "groupBoxReport";
      this.groupBoxReport.Padding = new System.Windows.Forms.Padding(4);
      this.groupBoxReport.Size = new System.Drawing.Size(845, 473);
      this.groupBoxReport.TabIndex = 3;
      this.groupBoxReport.TabStop = false;
      this.groupBoxReport.Text = "Отчёт";
      // 
      // Report
      // 
      this.Report.Dock = System.Windows.Forms.DockStyle.Fill;
      this.Report.DocumentMapCollapsed = true;
      this.Report.DocumentMapWidth = 80;
      this.Report.Location = new System.Drawing.Point(4, 23);
      this.Report.Margin = new System.Windows.Forms.Padding(4);
      this.Report.Name = "Report";
      this.Report.Size = new System.Drawing.Size(837, 446);
      this.Report.TabIndex = 0;
      this.Report.Tag = "NoTexture";
      this.Report.ReportRefresh += new System.ComponentModel.CancelEventHandler(this.Report_ReportRefresh);
      // 
      // toolStripGang
      // 
      this.toolStripGang.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripGang.ImeMode = System.Windows.Forms.ImeMode.On;
      this.toolStripGang.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabelGang,
            this.ComboBoxGangs,
            this.toolStripSeparator1,
            this.toolStripButtonExportToWord,
            this.ProgressBar});
      this.toolStripGang.Location = new System.Drawing.Point(0, 0);
      this.toolStripGang.Name = "toolStripGang";
      this.toolStripGang.Size = new System.Drawing.Size(845, 25);
      this.toolStripGang.TabIndex = 4;
      this.toolStripGang.Tag = "texture_second";
      this.toolStripGang.VisibleChanged += new System.EventHandler(this.toolStripGang_VisibleChanged);
      // 
      // toolStripLabelGang
      // 
      this.toolStripLabelGang.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold);
      this.toolStripLabelGang.Name = "toolStripLabelGang";
      this.toolStripLabelGang.Size = new System.Drawing.Size(78, 22);
      this.toolStripLabelGang.Text = "По сменам:";
      // 
      // ComboBoxGangs
      // 
      this.ComboBoxGangs.AutoSize = false;
      this.ComboBoxGangs.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
      this.ComboBoxGangs.Name = "ComboBoxGangs";
      this.ComboBoxGangs.Size = new System.Drawing.Size(265, 22);
      this.ComboBoxGangs.Tag = "Дежурные смены";
      this.ComboBoxGangs.TextChanged += new System.EventHandler(this.ComboBoxGangs_TextChanged);
      // 
      // toolStripSeparator1
      // 
      this.toolStripSeparator1.Name = "toolStripSeparator1";
      this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
      // 
      // toolStripButtonExportToWord
      // 
      this.toolStripButtonExportToWord.BackColor = System.Drawing.Color.Transparent;
      this.toolStripButtonExportToWord.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold);
      this.toolStripButtonExportToWord.Image = global::Zavpit.Properties.Resources.word;
      this.toolStripButtonExportToWord.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.toolStripButtonExportToWord.Name = "toolStripButtonExportToWord";
      this.toolStripButtonExportToWord.Size = new System.Drawing.Size(60, 22);
      this.toolStripButtonExportToWord.Tag = "";
      this.toolStripButtonExportToWord.Text = "&Word";
      this.toolStripButtonExportToWord.ToolTipText = "Экспорт в Word";
      this.toolStripButtonExportToWord.Click += new System.EventHandler(this.toolStripButtonExportToWord_Click);
      // 
      // ProgressBar
      // 
      this.ProgressBar.Name = "ProgressBar";
      this.ProgressBar.Size = new System.Drawing.Size(100, 22);
      this.ProgressBar.Step = 1;
      this.ProgressBar.ToolTipText = "Экспорт в Word";
      this.ProgressBar.Visible = false;
      // 
      // tblPrintListBindingSource
      // 
      this.tblPrintListBindingSource.DataMember = "tblPrintList";
      this.tblPrintListBindingSource.DataSource = typeof(dbZavpitReports.DataSetZavpitReports);
      // 
      // frmReport
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 18F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
      this.ClientSize = new System.Drawing.Size(845, 501);
      this.Controls.Add(this.groupBoxReport);
      this.Controls.Add(this.toolStripGang);
      this.Font = new System.Drawing.Font("Comic Sans MS", 9.75F);
      this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(32)))), ((int)(((byte)(48)))), ((int)(((byte)(40)))));
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.Margin = new System.Windows.Forms.Padding(5, 6, 5, 6);
      this.Name = "frmReport";
      this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
      this.Text = "frmReport";
      this.Load += new System.EventHandler(this.frmReport_Load);
      this.Activated += new System.EventHandler(this.frmReport_Activated);
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmReport_FormClosing);
      this.Controls.SetChildIndex(this.toolStripGang, 0);
      this.Controls.SetChildIndex(this.groupBoxReport, 0);
      this.Controls.SetChildIndex(this.pictureBoxIcon, 0);
      ((System.ComponentModel.ISupportInitialize)(this.bindingSourceData)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bindingSourceReports)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).EndInit();
      this.groupBoxReport.ResumeLayout(false);
      this.toolStripGang.ResumeLayout(false);
      this.toolStripGang.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.tblPrintListBindingSource)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion
  }
}
