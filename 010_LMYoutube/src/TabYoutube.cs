/*
 * Shows and edits the settings of one Youtube object: source address, start and end times,
 * autoplay, theme and loop. The constructor gets the kernel from the wrapped object, reads the
 * application language and loads the string resources. Init fills the controls from the object's
 * m_content dictionary and only then sets m_blnInitDone, so the handlers do nothing while the
 * controls are being filled. Once init is done, the list and number handlers compare the control
 * with the stored value, push an undo step on the kernel and then write the new value into
 * m_content. The source box pushes undo and writes every time it is left, and Reset swaps in
 * another object and runs Init again.
 */
using KernelManageObject;
using LitJson;
using System;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace LMYoutube
{

    /// <summary>
    /// Composant : fenêtre d'options et de contenu de l'objet Youtube.
    /// </summary>
    public partial class TabYoutube : UserControl
    {
        
        /// <summary>
        /// Kernel-side object being edited; it is passed by reference to every PushUndoModifyObject
        /// call.
        /// </summary>
        public LMHypKernelWrp11.CLMObject m_objwrp;
        /// <summary>
        /// Its m_content entries "src", "start", "end", "autoplay", "theme" and "loop" are what the
        /// controls read and write.
        /// </summary>
        public OBJYoutube m_obj;

        public LMHypKernelWrp11.CLMKernel m_kernel;
        /// <summary>
        /// Parts of the application language split on '-', for example "fr-FR" gives lang "fr" and
        /// slang "FR".
        /// </summary>
        public String lang;
        public String slang;

        internal System.Windows.Forms.Panel PanelBottom;
        internal System.Windows.Forms.Panel PanelName;
        internal LanneTec.UCManageNameAndAlt UcManageNameAndAlt1;
        internal System.Windows.Forms.Panel Panel1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtSrc;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.NumericUpDown numEndTime;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.NumericUpDown numStartTime;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox cbxTheme;
        private System.Windows.Forms.ComboBox cbxAutoplay;
        private LMUtilRes11.LMShadowLine lmShadowLine1;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.ComboBox cbxLoop;
        /// <summary>
        /// Supplies the texts of the combo box items filled in FillTab.
        /// </summary>
        private System.Resources.ResourceManager ResMan;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Stays false until FillTab has run, so handlers fired by filling the controls change
        /// nothing and push no undo step.
        /// </summary>
        private bool m_blnInitDone=false;

        /// <summary>
        /// constructeur.
        /// </summary>
        public TabYoutube( OBJYoutube objmanage, LMHypKernelWrp11.CLMObject obj)
        {
            m_obj = objmanage;
            m_objwrp = obj;
            object kernel = m_kernel;
            // The kernel comes back through the out parameter, so the earlier value of kernel is
            // simply overwritten.
            m_objwrp.GetKernel(out kernel);
            m_kernel = (LMHypKernelWrp11.CLMKernel)kernel;

            string lang, slang;
            m_kernel.GetAppliactionLanguage(out lang);

            // The language must contain a hyphen, since langLst[1] is read without a check.
            string[] langLst = lang.Split('-');

            this.lang = langLst[0];
            this.slang = langLst[1];

            ResMan = new System.Resources.ResourceManager("LMYoutube.strings", GetType().Assembly);

            InitializeComponent();

         

            // The name and alt panel is hidden unless the core context reports a mobile target.
            if (!LMWebCreatorCommon.Context.CoreCtx.IsMobile)
                PanelName.Visible = false;
           

        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {

            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Code généré par le Concepteur de composants

        /// <summary>
        /// Méthode requise pour la prise en charge du concepteur - ne modifiez pas
        /// le contenu de cette méthode avec l'éditeur de code.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TabYoutube));
            this.PanelBottom = new System.Windows.Forms.Panel();
            this.PanelName = new System.Windows.Forms.Panel();
            this.UcManageNameAndAlt1 = new LanneTec.UCManageNameAndAlt();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.lmShadowLine1 = new LMUtilRes11.LMShadowLine();
            this.label8 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.cbxLoop = new System.Windows.Forms.ComboBox();
            this.cbxTheme = new System.Windows.Forms.ComboBox();
            this.cbxAutoplay = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.numEndTime = new System.Windows.Forms.NumericUpDown();
            this.label5 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.numStartTime = new System.Windows.Forms.NumericUpDown();
            this.label2 = new System.Windows.Forms.Label();
            this.txtSrc = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.PanelName.SuspendLayout();
            this.Panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEndTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numStartTime)).BeginInit();
            this.SuspendLayout();
            // 
            // PanelBottom
            // 
            resources.ApplyResources(this.PanelBottom, "PanelBottom");
            this.PanelBottom.Name = "PanelBottom";
            // 
            // PanelName
            // 
            this.PanelName.Controls.Add(this.UcManageNameAndAlt1);
            resources.ApplyResources(this.PanelName, "PanelName");
            this.PanelName.Name = "PanelName";
            // 
            // UcManageNameAndAlt1
            // 
            resources.ApplyResources(this.UcManageNameAndAlt1, "UcManageNameAndAlt1");
            this.UcManageNameAndAlt1.Name = "UcManageNameAndAlt1";
            // 
            // Panel1
            // 
            this.Panel1.Controls.Add(this.lmShadowLine1);
            this.Panel1.Controls.Add(this.label8);
            this.Panel1.Controls.Add(this.label9);
            this.Panel1.Controls.Add(this.label7);
            this.Panel1.Controls.Add(this.label6);
            this.Panel1.Controls.Add(this.cbxLoop);
            this.Panel1.Controls.Add(this.cbxTheme);
            this.Panel1.Controls.Add(this.cbxAutoplay);
            this.Panel1.Controls.Add(this.label4);
            this.Panel1.Controls.Add(this.numEndTime);
            this.Panel1.Controls.Add(this.label5);
            this.Panel1.Controls.Add(this.label3);
            this.Panel1.Controls.Add(this.numStartTime);
            this.Panel1.Controls.Add(this.label2);
            this.Panel1.Controls.Add(this.txtSrc);
            this.Panel1.Controls.Add(this.label1);
            resources.ApplyResources(this.Panel1, "Panel1");
            this.Panel1.Name = "Panel1";
            // 
            // lmShadowLine1
            // 
            resources.ApplyResources(this.lmShadowLine1, "lmShadowLine1");
            this.lmShadowLine1.Name = "lmShadowLine1";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // cbxLoop
            // 
            this.cbxLoop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxLoop.FormattingEnabled = true;
            resources.ApplyResources(this.cbxLoop, "cbxLoop");
            this.cbxLoop.Name = "cbxLoop";
            this.cbxLoop.SelectedIndexChanged += new System.EventHandler(this.cbxLoop_SelectedIndexChanged);
            // 
            // cbxTheme
            // 
            this.cbxTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxTheme.FormattingEnabled = true;
            resources.ApplyResources(this.cbxTheme, "cbxTheme");
            this.cbxTheme.Name = "cbxTheme";
            this.cbxTheme.SelectedIndexChanged += new System.EventHandler(this.cbxTheme_SelectedIndexChanged);
            // 
            // cbxAutoplay
            // 
            this.cbxAutoplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxAutoplay.FormattingEnabled = true;
            resources.ApplyResources(this.cbxAutoplay, "cbxAutoplay");
            this.cbxAutoplay.Name = "cbxAutoplay";
            this.cbxAutoplay.SelectedIndexChanged += new System.EventHandler(this.cbxAutoplay_SelectedIndexChanged);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // numEndTime
            // 
            resources.ApplyResources(this.numEndTime, "numEndTime");
            this.numEndTime.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numEndTime.Name = "numEndTime";
            this.numEndTime.Leave += new System.EventHandler(this.numEndTime_Leave);
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // numStartTime
            // 
            resources.ApplyResources(this.numStartTime, "numStartTime");
            this.numStartTime.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numStartTime.Name = "numStartTime";
            this.numStartTime.Leave += new System.EventHandler(this.numStartTime_Leave);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // txtSrc
            // 
            resources.ApplyResources(this.txtSrc, "txtSrc");
            this.txtSrc.Name = "txtSrc";
            this.txtSrc.KeyUp += new System.Windows.Forms.KeyEventHandler(this.txtSrc_KeyUp);
            this.txtSrc.Leave += new System.EventHandler(this.txtSrc_Leave);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // TabYoutube
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.PanelBottom);
            this.Controls.Add(this.PanelName);
            this.Name = "TabYoutube";
            this.PanelName.ResumeLayout(false);
            this.Panel1.ResumeLayout(false);
            this.Panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numEndTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numStartTime)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        /// <summary>
        /// initialisation du composant .
        /// </summary>
        public void Init()
        {
            // Repeat calls do nothing; Reset clears the flag to force a refill.
            if (m_blnInitDone)
                return;

            // init des informations de la fenêtre.
            UcManageNameAndAlt1.Init(m_kernel, m_objwrp, m_obj.GetPresetName());
            // Runs before the flag is set, so the SelectedIndex assignments inside raise handlers
            // that return at once.
            FillTab();

            m_blnInitDone = true;

        }
        public void Reset( OBJYoutube objmanage, LMHypKernelWrp11.CLMObject obj)
        {
            // m_kernel is kept from the constructor and is not fetched again from the new object.
            m_blnInitDone = false;
            m_obj = objmanage;
            m_objwrp = obj;
            Init();
        }
        /// <summary>
        /// remplit les variables du tab.
        /// </summary>
        private void FillTab()
        {
            // Direct casts: "src" must hold a string and "start" and "end" ints within the
            // controls' range (Maximum 100000), or the assignment throws.
            txtSrc.Text = (string)m_obj.m_content["src"];
            numStartTime.Value = (int)m_obj.m_content["start"];
            numEndTime.Value = (int)m_obj.m_content["end"];


            //autoplay constructions
            cbxAutoplay.Items.Clear();
            // Item order is the stored value: index 0 means no autoplay, index 1 autoplay.
            cbxAutoplay.Items.Add(ResMan.GetObject("RES_AUTOPLAY_NO"));//not autoplay
            cbxAutoplay.Items.Add(ResMan.GetObject("RES_AUTOPLAY_YES"));
            cbxAutoplay.SelectedIndex = (int)m_obj.m_content["autoplay"];

            //theme construction
            cbxTheme.Items.Clear();
            // Index 0 is dark, index 1 light; the stored theme is that index.
            cbxTheme.Items.Add(ResMan.GetObject("RES_THEME_DARK"));
            cbxTheme.Items.Add(ResMan.GetObject("RES_THEME_LIGHT"));
            cbxTheme.SelectedIndex = (int)m_obj.m_content["theme"];

            //loop construction
            cbxLoop.Items.Clear();
            cbxLoop.Items.Add(ResMan.GetObject("RES_LOOP_NO"));

            cbxLoop.Items.Add(ResMan.GetObject("RES_LOOP_YES"));
            // Loop is stored as text: exactly "false" selects index 0, anything else selects index
            // 1.
            cbxLoop.SelectedIndex = ((m_obj.m_content["loop"]).ToString() == "false" )? 0 : 1;

        }

        

        private void cbxAutoplay_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_blnInitDone)
                return;

            // Re-selecting the stored item pushes no undo step.
            if ((int)m_obj.m_content["autoplay"] != cbxAutoplay.SelectedIndex)
            {
               

                // Undo!
                object objwrp = m_objwrp;
                // The undo step is pushed before m_content changes, the same order every handler
                // here uses.
                m_kernel.PushUndoModifyObject(ref objwrp, false);

                m_obj.m_content["autoplay"] = cbxAutoplay.SelectedIndex;
               
            }

        }

        private void cbxTheme_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_blnInitDone)
                return;

            if ((int)m_obj.m_content["theme"] != cbxTheme.SelectedIndex)
            {


                // Undo!
                object objwrp = m_objwrp;
                m_kernel.PushUndoModifyObject(ref objwrp, false);

                m_obj.m_content["theme"] = cbxTheme.SelectedIndex;
                
            }

        }

        private void txtSrc_Leave(object sender, EventArgs e)
        {
            if (!m_blnInitDone)
                return;



            // Undo!
            object objwrp = m_objwrp;
            m_kernel.PushUndoModifyObject(ref objwrp, false);

            // Matches each query parameter: a '?' or '&', the key as group 2, '=', then the value
            // up to the next '&'.
            Regex reg = new Regex(@"(\?|\&)([^=]+)\=([^&]+)");
            var match = reg.Matches(txtSrc.Text);

            //handling params in youtube url
            foreach (Match m in match)
            {
                // Upper-cased, so both "v" and "V" are recognised.
                var matchKey = m.Groups[2].Captures[0].ToString().ToUpper();
                switch (matchKey)
                {
                    //keeping only one param "v"
                    case "V":
                        // Keeps only the part before '?' plus the v parameter, for example
                        // "a?t=10&v=abc" becomes "a?v=abc"; the loop still walks the matches found
                        // in the original text.
                        txtSrc.Text = txtSrc.Text.Split('?')[0] + "?" + m.ToString().Substring(1);
                        break;
                }
            }

            // Stored even when the text did not change.
            m_obj.m_content["src"] = txtSrc.Text;
            
        }

        private void txtSrc_KeyUp(object sender, KeyEventArgs e)
        {
            if (!m_blnInitDone)
                return;

            TextBox txt = sender as TextBox;

            // Return goes through the same clean-up and store as leaving the box.
            if (e.KeyCode == Keys.Return)
                txtSrc_Leave(sender, null);

            if (e.KeyCode == Keys.Escape)
            {
                // Escape restores the stored address and puts the caret at its end.
                txt.Text = (string)m_obj.m_content["src"];
                txt.SelectionStart = txt.Text.Length;
               
            }
        }

        private void numStartTime_Leave(object sender, EventArgs e)
        {
            if (!m_blnInitDone)
                return;



            // The control value is cast to int before comparing and storing, so "start" stays an
            // int.
            if ((int)m_obj.m_content["start"] != (int)numStartTime.Value)
            {



                // Undo!
                object objwrp = m_objwrp;
                m_kernel.PushUndoModifyObject(ref objwrp, false);

                m_obj.m_content["start"] = (int)numStartTime.Value;
            }
        }

        private void numEndTime_Leave(object sender, EventArgs e)
        {
            if (!m_blnInitDone)
                return;

            if ((int)m_obj.m_content["end"] != (int)numEndTime.Value)
            {


                // Undo!
                object objwrp = m_objwrp;
                m_kernel.PushUndoModifyObject(ref objwrp, false);

                m_obj.m_content["end"] = (int)numEndTime.Value;
            }

        }

        private void cbxLoop_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_blnInitDone)
                return;

            // Compared as text, with index 0 mapped to "false" and any other index to "true", the
            // same mapping FillTab reads back.
            if (((string)m_obj.m_content["loop"]) != (cbxLoop.SelectedIndex != 0 ? "true" : "false"))
            {
              

                // Undo!
                object objwrp = m_objwrp;
                m_kernel.PushUndoModifyObject(ref objwrp, false);

                m_obj.m_content["loop"] = cbxLoop.SelectedIndex != 0 ? "true" : "false";
            }

        }

       



        /// <summary>
        /// Composant CLASSE : élément identifié par un id et un nom.
        /// </summary>
        public class PhotogalleryItem
        {

            /// <summary>
            /// constructeur.
            /// </summary>
            /// <param name="id"></param>
            /// <param name="name"></param>
            public PhotogalleryItem(string id, string name)
            {
                // A plain id and name pair; nothing in this control creates one.
                this.mID = id;
                this.mName = name;
            }

            private string mID;
            /// <summary>
            /// id du média.
            /// </summary>
            public string ID
            {
                get { return mID; }
                set { this.mID = value; }
            }

            private string mName;
            /// <summary>
            /// nom du média.
            /// </summary>
            public string Name
            {
                get { return mName; }
                set { this.mName = value; }
            }

        }

    }
}
