namespace LMWebCreatorCommon.Forms
{
  partial class FormProcessLog
  {
    private System.ComponentModel.IContainer components = null;

    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormProcessLog));
      this.ListView1 = new System.Windows.Forms.ListView();
      this.ColumnHeader1 = new System.Windows.Forms.ColumnHeader();
      this.ColumnHeader2 = new System.Windows.Forms.ColumnHeader();
      this.Panel1 = new System.Windows.Forms.Panel();
      this.cboxReportBug = new System.Windows.Forms.CheckBox();
      this.Panel2 = new System.Windows.Forms.Panel();
      this.ButOK = new System.Windows.Forms.Button();
      this.Panel1.SuspendLayout();
      this.Panel2.SuspendLayout();
      this.SuspendLayout();
      // 
      // ListView1
      // 
      this.ListView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.ColumnHeader1,
            this.ColumnHeader2});
      resources.ApplyResources(this.ListView1, "ListView1");
      this.ListView1.FullRowSelect = true;
      this.ListView1.HideSelection = false;
      this.ListView1.Name = "ListView1";
      this.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending;
      this.ListView1.UseCompatibleStateImageBehavior = false;
      this.ListView1.View = System.Windows.Forms.View.Details;
      // 
      // ColumnHeader1
      // 
      resources.ApplyResources(this.ColumnHeader1, "ColumnHeader1");
      // 
      // ColumnHeader2
      // 
      resources.ApplyResources(this.ColumnHeader2, "ColumnHeader2");
      // 
      // Panel1
      // 
      this.Panel1.Controls.Add(this.cboxReportBug);
      this.Panel1.Controls.Add(this.Panel2);
      resources.ApplyResources(this.Panel1, "Panel1");
      this.Panel1.Name = "Panel1";
      // 
      // cboxReportBug
      // 
      this.cboxReportBug.Checked = true;
      this.cboxReportBug.CheckState = System.Windows.Forms.CheckState.Checked;
      resources.ApplyResources(this.cboxReportBug, "cboxReportBug");
      this.cboxReportBug.Name = "cboxReportBug";
      this.cboxReportBug.UseVisualStyleBackColor = true;
      // 
      // Panel2
      // 
      this.Panel2.Controls.Add(this.ButOK);
      resources.ApplyResources(this.Panel2, "Panel2");
      this.Panel2.Name = "Panel2";
      // 
      // ButOK
      // 
      resources.ApplyResources(this.ButOK, "ButOK");
      this.ButOK.Name = "ButOK";
      this.ButOK.Click += new System.EventHandler(this.ButOK_Click);
      // 
      // FormProcessLog
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.Panel1);
      this.Controls.Add(this.ListView1);
      this.Name = "FormProcessLog";
      this.Panel1.ResumeLayout(false);
      this.Panel2.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    internal System.Windows.Forms.ListView ListView1;
    internal System.Windows.Forms.ColumnHeader ColumnHeader1;
    internal System.Windows.Forms.ColumnHeader ColumnHeader2;
    internal System.Windows.Forms.Panel Panel1;
    internal System.Windows.Forms.CheckBox cboxReportBug;
    internal System.Windows.Forms.Panel Panel2;
    internal System.Windows.Forms.Button ButOK;
  }
}
