/*
 * Hosts a tab that binds a photo-gallery object to its web service. It lists the galleries
 * returned by the service in one combo box, the chosen gallery's albums in another, and has a
 * checkbox for the albums button. Init fills the lists from the object's cached response or, if
 * there is none, starts a background fetch whose completion stores the list, refreshes the current
 * gallery from it and refills the controls. Selection handlers push an undo step, write the choice
 * into the object's CurrentPhotogallery and call ReGenerate. Two flags, m_blnInitDone and
 * m_instancesListIsReady, stop those handlers from acting while the code itself is filling the
 * controls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using LMHypKernelWrp11;
using System.Resources;
using System.Reflection;
using System.ComponentModel;
using BelreRio;
using Newtonsoft.Json;
using LanneTec;
using LMWebCreatorCommon;
using LMWebCreatorCommon.Context;
using LMServicePhotogallery.Model;
using LMServicePhotogallery.ViewModel;

namespace LMServicePhotogallery
{
    public partial class TabServicePhotogallery : UserControl
    {
        public CLMObject m_objwrp;
        public OBJServicePhotogallery m_obj;
        public CLMKernel m_kernel;
        /// <summary>
        /// Set by Init and cleared by Reset; while it is false, the selection handlers ignore their
        /// events.
        /// </summary>
        private bool m_blnInitDone; // permet au controle de savoir si on a déjà initialisé les propriétés
        // a true si le retour des instances est OK
        private bool m_instancesListIsReady;
        /// <summary>
        /// Backing field for m_formWebServicesBrowser; the property moves the FormClosed handler
        /// onto each new form, so closing the manage dialog reloads the gallery list.
        /// </summary>
        private FormWebServicesBrowser withEventsField_m_formWebServicesBrowser;
        FormWebServicesBrowser m_formWebServicesBrowser
        {
            get { return withEventsField_m_formWebServicesBrowser; }
            set
            {
                if (withEventsField_m_formWebServicesBrowser != null)
                {
                    withEventsField_m_formWebServicesBrowser.FormClosed -= FormWebServicesBrowser_FormClosed;
                }
                withEventsField_m_formWebServicesBrowser = value;
                if (withEventsField_m_formWebServicesBrowser != null)
                {
                    withEventsField_m_formWebServicesBrowser.FormClosed += FormWebServicesBrowser_FormClosed;
                }
            }
        }

        ResourceManager ResMan;

        /// <summary>
        /// Language and region parts of the application language tag, set in the constructor.
        /// </summary>
        public string lang;
        public string slang;

        internal Panel PanelTop;
        internal Panel PanelName;
        private ComboBox cbxPhotogalleries;
        private Button btnLoadPhotogalleries;
        private Button btnManage;
        private BackgroundWorker bgWorkerGetInstances;
        private Label label1;
        private Label label2;
        private ComboBox cbxAlbums;
        private Label label3;
        private CheckBox AlbumButtonVisibleCheckBox;
        internal LMUtilRes11.LMShadowLine LmShadowLine1;
        private UCWebServicesConnectionState webServicesConnectionState;
        internal UCManageNameAndAlt UcManageNameAndAlt1;
        private IContainer components;

        #region "Constructeur"

        /// <summary>
        /// Constructeur.
        /// </summary>
        public TabServicePhotogallery(OBJServicePhotogallery objmanage, CLMObject obj)
        {
            m_blnInitDone = false;
            m_instancesListIsReady = false;
            m_obj = objmanage;
            m_objwrp = obj;
            m_objwrp.GetKernel(out object objtmp);
            m_kernel = (CLMKernel)objtmp;
            //charge la langue actuelle
            m_kernel.GetAppliactionLanguage(out string laslang);
            // A tag such as "fr-FR" gives lang "fr" and slang "FR"; the tag needs a hyphen,
            // because index 1 is read unconditionally.
            var tabtmplang = laslang.Split('-');
            lang = tabtmplang[0];
            slang = tabtmplang[1];
            ResMan = new System.Resources.ResourceManager("LMServicePhotogallery.strings", this.GetType().Assembly);

            // The worker runs GetPhotogalleries off the UI thread, and its completion handler
            // fills the combo boxes.
            bgWorkerGetInstances = new BackgroundWorker();
            bgWorkerGetInstances.DoWork += new DoWorkEventHandler(bgWorkerGetInstances_DoWork);
            bgWorkerGetInstances.RunWorkerCompleted += new RunWorkerCompletedEventHandler(this.bgWorkerGetInstances_RunWorkerCompleted);

            // Cet appel est requis par le Concepteur de composants.
            InitializeComponent();

            if (!CoreCtx.IsMobile)
                // cache le panel qui gère le nom dans l'assistant, le nom de l'objet est déjà affiché dans l'assistant
                PanelName.Visible = false;

            // Binds the connection-state control to the same web service the fetch uses, so
            // RefreshData after a failed fetch shows that service's state.
            webServicesConnectionState.Init(m_obj.WebService);

        }
        #endregion

        #region "Composants"
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: builds the controls, applies their localized resources and attaches the
        /// click, selection and checkbox handlers.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(TabServicePhotogallery));
            this.PanelTop = new Panel();
            this.webServicesConnectionState = new UCWebServicesConnectionState();
            this.LmShadowLine1 = new LMUtilRes11.LMShadowLine();
            this.AlbumButtonVisibleCheckBox = new CheckBox();
            this.label3 = new Label();
            this.cbxAlbums = new ComboBox();
            this.label2 = new Label();
            this.label1 = new Label();
            this.btnManage = new Button();
            this.cbxPhotogalleries = new ComboBox();
            this.btnLoadPhotogalleries = new Button();
            this.PanelName = new Panel();
            this.UcManageNameAndAlt1 = new UCManageNameAndAlt();
            this.PanelTop.SuspendLayout();
            this.PanelName.SuspendLayout();
            this.SuspendLayout();
            // 
            // PanelTop
            // 
            this.PanelTop.Controls.Add(this.webServicesConnectionState);
            this.PanelTop.Controls.Add(this.LmShadowLine1);
            this.PanelTop.Controls.Add(this.AlbumButtonVisibleCheckBox);
            this.PanelTop.Controls.Add(this.label3);
            this.PanelTop.Controls.Add(this.cbxAlbums);
            this.PanelTop.Controls.Add(this.label2);
            this.PanelTop.Controls.Add(this.label1);
            this.PanelTop.Controls.Add(this.btnManage);
            this.PanelTop.Controls.Add(this.cbxPhotogalleries);
            this.PanelTop.Controls.Add(this.btnLoadPhotogalleries);
            resources.ApplyResources(this.PanelTop, "PanelTop");
            this.PanelTop.Name = "PanelTop";
            // 
            // webServicesConnectionState
            // 
            resources.ApplyResources(this.webServicesConnectionState, "webServicesConnectionState");
            this.webServicesConnectionState.Name = "webServicesConnectionState";
            // 
            // LmShadowLine1
            // 
            resources.ApplyResources(this.LmShadowLine1, "LmShadowLine1");
            this.LmShadowLine1.Name = "LmShadowLine1";
            // 
            // AlbumButtonVisibleCheckBox
            // 
            resources.ApplyResources(this.AlbumButtonVisibleCheckBox, "AlbumButtonVisibleCheckBox");
            this.AlbumButtonVisibleCheckBox.Name = "AlbumButtonVisibleCheckBox";
            this.AlbumButtonVisibleCheckBox.UseVisualStyleBackColor = true;
            this.AlbumButtonVisibleCheckBox.CheckedChanged += new EventHandler(this.AlbumButtonVisibleCheckBox_CheckedChanged);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // cbxAlbums
            // 
            this.cbxAlbums.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbxAlbums.FormattingEnabled = true;
            resources.ApplyResources(this.cbxAlbums, "cbxAlbums");
            this.cbxAlbums.Name = "cbxAlbums";
            this.cbxAlbums.SelectedIndexChanged += new EventHandler(this.cbxAlbums_SelectedIndexChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // btnManage
            // 
            resources.ApplyResources(this.btnManage, "btnManage");
            this.btnManage.Name = "btnManage";
            this.btnManage.UseVisualStyleBackColor = true;
            this.btnManage.Click += new EventHandler(this.btnManage_Click);
            // 
            // cbxPhotogalleries
            // 
            this.cbxPhotogalleries.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbxPhotogalleries.FormattingEnabled = true;
            resources.ApplyResources(this.cbxPhotogalleries, "cbxPhotogalleries");
            this.cbxPhotogalleries.Name = "cbxPhotogalleries";
            this.cbxPhotogalleries.SelectedIndexChanged += new EventHandler(this.cbxPhotogalleries_SelectedIndexChanged);
            // 
            // btnLoadPhotogalleries
            // 
            resources.ApplyResources(this.btnLoadPhotogalleries, "btnLoadPhotogalleries");
            this.btnLoadPhotogalleries.Name = "btnLoadPhotogalleries";
            this.btnLoadPhotogalleries.UseVisualStyleBackColor = true;
            this.btnLoadPhotogalleries.Click += new EventHandler(this.btnLoadPhotogalleries_Click);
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
            // TabServicePhotogallery
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.PanelTop);
            this.Controls.Add(this.PanelName);
            this.Name = "TabServicePhotogallery";
            this.PanelTop.ResumeLayout(false);
            this.PanelTop.PerformLayout();
            this.PanelName.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

        #region "Méthodes"
        /// <summary>
        /// Initialise la page avec les paramètres de l'objet
        /// </summary>
        public void Init()
        {
            // Repeated calls do nothing until Reset clears the flag, so the lists are not refilled
            // or fetched again.
            if (m_blnInitDone)
                return;

            // init tous les champs
            UcManageNameAndAlt1.Init(m_kernel, m_objwrp, m_obj.GetPresetName());
            // Runs while m_blnInitDone is still false, so the selection events raised by filling
            // the combo boxes change nothing.
            FillServicePhotogalleryTab();
            m_blnInitDone = true;
        }

        /// <summary>
        /// Réinitialise l'onglet avec les paramètres du nouvel objet
        /// </summary>
        /// <param name="objmanage"></param>
        /// <param name="obj"></param>
        public void Reset(OBJServicePhotogallery objmanage, CLMObject obj)
        {
            // Clearing the flag first is what lets Init run again for the new object.
            m_blnInitDone = false;
            m_obj = objmanage;
            m_objwrp = obj;
            Init();
        }

        /// <summary>
        /// Remplit l'onglet Service
        /// Effectue une requête pour charger les galeries si la liste n'existe pas.
        /// </summary>
        private void FillServicePhotogalleryTab()
        {
            // A list kept on the object from an earlier response is reused without a new request.
            if (m_obj.m_photogalleriesItemsFromRespone != null)
            {
                fillCbxPhotogalleries(m_obj.m_photogalleriesItemsFromRespone);
                fillCbxAlbums();
                UpdateAlbumsButtonCheckbox();
                // As after a reply, the user's changes count once the lists are filled.
                m_instancesListIsReady = true;
            }
            else
            {
                // RunWorkerAsync throws if the worker is already running, so a fetch in progress
                // is left to finish; CheckAccessToken is called before each fetch starts.
                if (!bgWorkerGetInstances.IsBusy)
                {
                    m_obj.WebService.CheckAccessToken();
                    bgWorkerGetInstances.RunWorkerAsync();
                }
            }
        }

        /// <summary>
        /// Fills the album list from the gallery selected in cbxPhotogalleries; the empty
        /// placeholder (ID -1) gives an empty list and no selection.
        /// </summary>
        private void fillCbxAlbums()
        {
            var p = cbxPhotogalleries.SelectedItem as PhotogalleryViewModel;
            Photogallery photogallery = p.ID > 0 ? p.GetModel() : null;
            List<AlbumViewModel> albumavm = new List<AlbumViewModel>();
            var pos = 0;
            if (photogallery != null)
            {
                for (var i = 0; i <= photogallery.albums.Count - 1; i++)
                {
                    albumavm.Add(new AlbumViewModel(photogallery.albums[i]));
                    // Preselects the gallery's SelectedAlbum or, if it has none, its default
                    // album; for example, album ids 4, 7 and 9 with no SelectedAlbum and
                    // defaultAlbumId 7 give pos 1. With no match, the first album is selected.
                    if ((photogallery.SelectedAlbum != null && photogallery.SelectedAlbum.id == photogallery.albums[i].id) ||
                        photogallery.SelectedAlbum == null && photogallery.defaultAlbumId == photogallery.albums[i].id)
                        pos = i;
                }
            }
            cbxAlbums.DataSource = albumavm;
            cbxAlbums.DisplayMember = "Name";
            cbxAlbums.ValueMember = "Id";
            // Setting SelectedIndex to 0 on an empty list would throw, hence the check.
            if (albumavm.Any())
                cbxAlbums.SelectedIndex = pos;
        }

        /// <summary>
        /// Builds the gallery list with an empty placeholder first, so each combo index is the list
        /// index plus 1.
        /// </summary>
        private void fillCbxPhotogalleries(List<Photogallery> photogalleries)
        {
            List<PhotogalleryViewModel> photogalerryvm = new List<PhotogalleryViewModel>();
            var pos = 0;
            // texte vide
            photogalerryvm.Add(new PhotogalleryViewModel(new Photogallery { id = -1, name = "" }));
            for (var i = 0; i <= photogalleries.Count - 1; i++)
            {
                Photogallery p = photogalleries[i];
                // Copies the current album choice onto the matching list entry, because
                // fillCbxAlbums reads SelectedAlbum from the selected entry.
                if (m_obj.CurrentPhotogallery != null && p.id == m_obj.CurrentPhotogallery.id )
                    p.SelectedAlbum = m_obj.CurrentPhotogallery.SelectedAlbum;
                photogalerryvm.Add(new PhotogalleryViewModel(p));
                // For example, the current gallery at list index 2 gives combo index 3; with no
                // current gallery or no match, the placeholder at index 0 is selected.
                if (m_obj.CurrentPhotogallery != null && m_obj.CurrentPhotogallery.id == photogalleries[i].id)
                    pos = (i + 1);
            }
            cbxPhotogalleries.DataSource = photogalerryvm;
            cbxPhotogalleries.DisplayMember = "Name";
            cbxPhotogalleries.ValueMember = "Id";
            cbxPhotogalleries.SelectedIndex = pos;
        }

        /// <summary>
        /// Evenement au clic sur "charger les instances".
        /// Relance la requête de récupération des instances
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnLoadPhotogalleries_Click(object sender, EventArgs e)
        {
            // The same guarded fetch as in FillServicePhotogalleryTab, here run even when a cached
            // list exists.
            if (!bgWorkerGetInstances.IsBusy)
            {
                m_obj.WebService.CheckAccessToken();
                bgWorkerGetInstances.RunWorkerAsync();
            }
        }

        private void cbxPhotogalleries_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_blnInitDone && m_instancesListIsReady)
            {
                // The albums are refilled before the undo push, while CurrentPhotogallery still
                // holds the old gallery; the flag is cleared meanwhile so the album list's own
                // selection event changes no data.
                m_instancesListIsReady = false;
                fillCbxAlbums();
                m_instancesListIsReady = true;
                // The undo step is pushed before the object changes, so undo restores the previous
                // gallery.
                object objtmp = m_objwrp;
                m_kernel.PushUndoModifyObject(ref objtmp, false);
                var p = cbxPhotogalleries.SelectedItem as PhotogalleryViewModel;
                // The placeholder (ID -1) clears the gallery; otherwise CurrentPhotogallery
                // becomes the very Photogallery held in the cached list, not a copy.
                m_obj.CurrentPhotogallery = p.ID > 0 ? p.GetModel() : null;
                m_obj.ReGenerate();
                UpdateAlbumsButtonCheckbox();
            }
        }

        private void cbxAlbums_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_blnInitDone && m_instancesListIsReady)
            {
                // With the placeholder gallery selected there is nothing to store.
                if (m_obj.CurrentPhotogallery != null)
                {
                    object objtmp = m_objwrp;
                    m_kernel.PushUndoModifyObject(ref objtmp, false);
                    var p = cbxAlbums.SelectedItem as AlbumViewModel;
                    var p2 = cbxPhotogalleries.SelectedItem as PhotogalleryViewModel;
                    // The default album is stored as null. For example, with defaultAlbumId 7,
                    // picking album 7 gives null and picking album 9 gives album 9; fillCbxAlbums
                    // maps null back to the default.
                    m_obj.CurrentPhotogallery.SelectedAlbum = p.ID != m_obj.CurrentPhotogallery.defaultAlbumId ? p.GetModel() : null;
                    // Mirrors the choice on the list entry, so refilling the albums keeps it.
                    if (p2 != null)
                        p2.GetModel().SelectedAlbum = m_obj.CurrentPhotogallery.SelectedAlbum;
                    m_obj.ReGenerate();
                }
            }
        }

        private void btnManage_Click(object sender, EventArgs e)
        {
            // edition du service, afin de fermer et de recharger les listes
            m_formWebServicesBrowser = new FormWebServicesBrowser(m_obj.getInstancesEditURL());
            // ShowDialog blocks until the browser closes; FormClosed then triggers a reload
            // through the handler the property attached.
            m_formWebServicesBrowser.ShowDialog();
        }

        /// <summary>
        /// Reloads so that galleries or albums edited in the browser appear; skipped if a fetch is
        /// already running.
        /// </summary>
        private void FormWebServicesBrowser_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            // si le manager ferme on reload la liste
            if (!bgWorkerGetInstances.IsBusy)
            {
                m_obj.WebService.CheckAccessToken();
                bgWorkerGetInstances.RunWorkerAsync();
            }
        }
        #endregion

        #region "GetInstances"
        void bgWorkerGetInstances_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                // Cleared at the start of the fetch, so combo changes while it runs, and the
                // refill on completion, are ignored by the handlers.
                m_instancesListIsReady = false;
                // GetPhotogalleries returns a list, possibly empty, unless it throws.
                e.Result = m_obj.WebService.GetPhotogalleries();
            }
            catch (Exception ex)
            {
                // On failure the token is dropped and the connection-state control refreshed;
                // Result stays null, which the completion handler reads as a failed request.
                Logger.LogError(ex, "Error getting Photogalleries");
                m_obj.WebService.RemoveAccessToken();
                webServicesConnectionState.RefreshData();
            }
        }

        void bgWorkerGetInstances_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                // A null result means the request failed, and the previous list and selection are
                // kept, and with them the user's changes once a list was shown.
                if (e.Result == null)
                {
                    m_instancesListIsReady = m_obj.m_photogalleriesItemsFromRespone != null;
                    return;
                }
                // met le résultat de l'interrogation du WS dans la combobox des galeries
                m_obj.m_photogalleriesItemsFromRespone = e.Result as List<Photogallery>;
                // The current gallery may be a separate object restored with the document, so its
                // name, default album, albums and route are refreshed from the matching entry,
                // while its SelectedAlbum and AlbumsButtonVisible are kept.
                foreach (Photogallery p in m_obj.m_photogalleriesItemsFromRespone)
                {
                    // l'instance peut potentiellement être changée; c'est le même ID mais tout le reste a changé
                    // on populate l'objet avec les donnéees du service
                    if (m_obj.CurrentPhotogallery != null && p.id == m_obj.CurrentPhotogallery.id)
                    {
                        m_obj.CurrentPhotogallery.name = p.name;
                        m_obj.CurrentPhotogallery.defaultAlbumId = p.defaultAlbumId;
                        m_obj.CurrentPhotogallery.albums = p.albums;
                        m_obj.CurrentPhotogallery.route = p.route;
                    }
                }
                // Filled while m_instancesListIsReady is false, so the selection events this
                // raises change nothing; the flag is set only afterwards.
                fillCbxPhotogalleries(m_obj.m_photogalleriesItemsFromRespone);
                fillCbxAlbums();
                UpdateAlbumsButtonCheckbox();
                m_instancesListIsReady = true;
                // Regenerates once with the refreshed gallery data.
                m_obj.ReGenerate();
            }
            catch (Exception ex)
            {
                Logger.LogError(ex, "Error getting Photogalleries instances");
            }
        }

        #endregion

        #region "AlbumVisibility"
        /// <summary>
        /// Leaves the box disabled and unchecked unless the current gallery has more than one
        /// album; in that case the box shows the gallery's AlbumsButtonVisible value. Changing
        /// Checked here raises CheckedChanged, which the handler acts on only when both flags are
        /// set.
        /// </summary>
        private void UpdateAlbumsButtonCheckbox()
        {
            AlbumButtonVisibleCheckBox.Enabled = false;
            AlbumButtonVisibleCheckBox.Checked = false;
            if (m_obj.CurrentPhotogallery != null)
            {
                AlbumButtonVisibleCheckBox.Enabled = (m_obj.CurrentPhotogallery.albums.Count > 1);
                if (AlbumButtonVisibleCheckBox.Enabled)
                    AlbumButtonVisibleCheckBox.Checked = m_obj.CurrentPhotogallery.AlbumsButtonVisible;
            }
        }
        /// <summary>
        /// Writes the flag onto the current gallery and regenerates; with no gallery chosen,
        /// nothing is stored.
        /// </summary>
        private void AlbumButtonVisibleCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (m_blnInitDone && m_instancesListIsReady)
            {
                if (m_obj.CurrentPhotogallery != null)
                {
                    m_obj.CurrentPhotogallery.AlbumsButtonVisible = AlbumButtonVisibleCheckBox.Checked;
                    m_obj.ReGenerate();
                }
            }
        }
        #endregion

    }
}
