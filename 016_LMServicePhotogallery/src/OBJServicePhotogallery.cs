/*
 * Represents a photo gallery element on an editor page. It keeps the chosen gallery as a
 * Photogallery object, saves and loads it as one JSON line, and exports it as an iframe pointing
 * at the gallery's preview route, or as a rendered placeholder PNG when no gallery is set. On the
 * design surface, ReGenerate starts a background worker that downloads a preview image sized to
 * the object; Draw shows a pixelated copy until a fresh download is ready. After each download the
 * kernel is told about the change so the object is redrawn. Init must run first, since it creates
 * the kernel reference, property class, web service and worker that the other members use.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Net;
using System.Resources;
using System.Windows.Forms;
using KernelManageObject;
using KernFileIO;
using LMServicePhotogallery.Model;
using LMServicePhotogallery.WebService;
using LMWebCreatorCommon.Context.Pages;
using LanneTec;
using Newtonsoft.Json;

namespace LMServicePhotogallery
{
    public partial class OBJServicePhotogallery : CLMManageObject
    {
        /// <summary>
        /// Kernel taken from the object wrapper in Init and cleared in Destroy; ReGenerate does
        /// nothing while it is null.
        /// </summary>
        private LMHypKernelWrp11.CLMKernel m_kernel;
        public ServicePhotogalleryPropertyClass m_netcomclass;
        public Bitmap m_bmpDraw = null;
        public Bitmap m_bmpThumbnail = null;
        /// <summary>
        /// Preview image written by the background worker and read by Draw and DrawThumbnail, which
        /// copy it to a local first so the reference cannot change between their null check and the
        /// drawing call.
        /// </summary>
        public Bitmap m_snappyShot = null;
        /// <summary>
        /// Set to true only after a download has decoded; it is cleared as each new download
        /// starts, which makes Draw pixelate the previous image meanwhile.
        /// </summary>
        private bool m_snappyShotIsReady = false;
        /// <summary>
        /// A preview dropped after a failed download is parked here and disposed in
        /// RunWorkerCompleted, which runs after DoWork finishes.
        /// </summary>
        private Bitmap m_snappyShotToDispose = null;
        /// <summary>
        /// True while a download is in progress; GetAnchorFlags reads it to switch off the resize
        /// handles.
        /// </summary>
        private bool m_isLoadinSnappyShot = false;
        public Photogallery CurrentPhotogallery { get; set; } = null;
        private ResourceManager m_ResMan = null;

        public List<Photogallery> m_photogalleriesItemsFromRespone = null;

        public OBJServicePhotogallery()
        {
            m_vbh = new VBHelpers();
        }

        public void InitializeContent()
        {
        }

        public override void Destroy()
        {
            base.Destroy();

            m_kernel = null;
            m_privateobjectwrp = null;
        }

        public override void Init(object objet)
        {
            m_ResMan = new ResourceManager("LMServicePhotogallery.strings", GetType().Assembly);
            // Must be assigned before GetKernel, because m_objectwrp is a cast of this field.
            m_privateobjectwrp = objet;
            m_objectwrp.GetKernel(out var kernel);

            m_kernel = (LMHypKernelWrp11.CLMKernel)kernel;

            m_netcomclass = new ServicePhotogalleryPropertyClass(m_objectwrp, this);

            // Save and getInstancesEditURL go through this web service for the page language,
            // gallery list and edit routes.
            WebService = new PhotogalleryWebService(ref m_kernel);

            // ReGenerate returns early while m_kernel is null, so it cannot reach this worker
            // before Init has created it.
            bgWorkerGetSnappyShot = new System.ComponentModel.BackgroundWorker();
            bgWorkerGetSnappyShot.DoWork += new System.ComponentModel.DoWorkEventHandler(bgWorkerGetSnappyShot_DoWork);
            bgWorkerGetSnappyShot.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(bgWorkerGetSnappyShot_RunWorkerCompleted);

            m_bmpDraw = m_ResMan.GetObject("ImageDraw") as Bitmap;
            m_bmpThumbnail = m_ResMan.GetObject("ImageThumbnail") as Bitmap;
            // Magenta pixels of the thumbnail icon become transparent.
            m_bmpThumbnail.MakeTransparent(Color.Magenta);
            SupportsApparition = true;

            InitializeContent();

            // On mobile the object floats at full width with 3-unit top and bottom margins.
            if (LMWebCreatorCommon.Context.CoreCtx.IsMobile)
            {
                m_objectwrp.floating = 1;
                m_objectwrp.IsFullWidth = 1;
                m_objectwrp.margin_top = 3;
                m_objectwrp.margin_bottom = 3;
                m_objectwrp.margin_left = 0;
                m_objectwrp.margin_left = 0;
            }
        }

        public override string ObjectName
        {
            get
            {
                if (m_objectwrp == null) return "";
                return m_objectwrp.objectname;
            }
        }

        public LMHypKernelWrp11.CLMObject m_objectwrp => m_privateobjectwrp as LMHypKernelWrp11.CLMObject;

        /// <summary>
        /// Reads the single JSON line written by Save, restores the gallery and starts a preview
        /// download; any exception makes the load report false.
        /// </summary>
        public override bool Load(KernFileIO.KernFileIO fio)
        {
            try
            {
                string data = "";
                fio.LoadStringReadLine(ref data);
                CurrentPhotogallery = JsonConvert.DeserializeObject<Photogallery>(data);
                ReGenerate();
            }
            catch
            {
                return false;
            }

            return true;
        }

        public override string SetPageMarkerTag()
        {
            return "ServicePhotogallery {";
        }

        /// <summary>
        /// If the stored gallery's route language differs from the page language, its route and
        /// albums are replaced by those of the gallery with the same id from the web service, so
        /// the saved routes follow the page language. A failed lookup is ignored and the current
        /// data is still written, and the method reports true.
        /// </summary>
        public override bool Save(KernFileIO.KernFileIO fio)
        {
            try
            {
                if (CurrentPhotogallery != null && this.WebService.GetPageLanguage() != CurrentPhotogallery.route.pageLang)
                {
                    foreach (var curGallery in this.WebService.GetPhotogalleries())
                    {
                        if (curGallery.id == CurrentPhotogallery.id)
                        {
                            CurrentPhotogallery.route = curGallery.route;
                            CurrentPhotogallery.albums = curGallery.albums;
                            break;
                        }
                    }
                }
            }
            catch (Exception exception)
            {
            }
            var strContent = JsonConvert.SerializeObject(CurrentPhotogallery);
            fio.WriteString(strContent);
            return true;
        }

        /// <summary>
        /// Returns a new bitmap, leaving the original untouched: it walks 20×10 pixel blocks,
        /// averages the ARGB channels of each block and fills the block with that colour. Draw
        /// calls it on every repaint while the preview is not ready.
        /// </summary>
        private Bitmap PixelateImage(ref Bitmap originalBitmap)
        {
            Graphics g = null;

            Bitmap copyBitmap = new Bitmap(originalBitmap);
            g = Graphics.FromImage(copyBitmap);

            for (int x = 0; x <= originalBitmap.Width; x += 20)
            {
                for (int y = 0; y <= originalBitmap.Height; y += 10)
                {
                    int newWidth = 20;
                    int newHeight = 10;

                    int currentX = x;
                    int currentY = y;

                    // Prevents X from going negative off the left side
                    if (currentX < 0) currentX = 0;

                    // A block reaching the right edge shrinks to width - x - 1: for a
                    // 45-pixel-wide image the block at x=40 becomes 4 wide, covering pixels 40 to
                    // 43; a result of zero or less skips the block.
                    if (currentX + newWidth >= originalBitmap.Width)
                    {
                        newWidth = ((originalBitmap.Width - currentX) - 1);
                    }

                    if (newWidth <= 0) continue;

                    // Prevents Y from going negative off the top
                    if (currentY < 0) currentY = 0;

                    // Ensures the Y pixel box of pixels is within the bounds of the Graphics object
                    if (currentY + newHeight >= originalBitmap.Height)
                    {
                        // Same trim for the bottom edge: for a 25-pixel-high image the block at
                        // y=20 becomes 4 high.
                        newHeight = ((originalBitmap.Height - currentY) - 1);
                    }

                    if (newHeight <= 0) continue;

                    // Pixeling adjustment
                    {
                        Color newColor = new Color();
                        int alphaChannel = 0, redChannel = 0, greenChannel = 0, blueChannel = 0;

                        // Computations
                        try
                        {
                            // Sums the colors of pixels in the averaging space
                            for (int y2 = 0; y2 <= newHeight - 1; y2++)
                            {
                                for (int x2 = 0; x2 <= newWidth - 1; x2++)
                                {
                                    newColor = originalBitmap.GetPixel(currentX + x2, currentY + y2);
                                    alphaChannel += newColor.A;
                                    redChannel += newColor.R;
                                    greenChannel += newColor.G;
                                    blueChannel += newColor.B;
                                }
                            }
                        }
                        catch (ArgumentOutOfRangeException) { }

                        // Computes the average
                        alphaChannel = (alphaChannel / (newWidth * newHeight));
                        redChannel = (redChannel / (newWidth * newHeight));
                        greenChannel = (greenChannel / (newWidth * newHeight));
                        blueChannel = (blueChannel / (newWidth * newHeight));

                        // Protection against some computation error, generally never used, just in case
                        if (alphaChannel > 255) alphaChannel = 255;
                        if (alphaChannel > 255) alphaChannel = 255;
                        if (redChannel > 255) redChannel = 255;
                        if (greenChannel > 255) greenChannel = 255;
                        if (blueChannel > 255) blueChannel = 255;

                        // Generates a new brush filled with the averaged color, and fills the space
                        var filler = new SolidBrush(Color.FromArgb(alphaChannel, redChannel, greenChannel, blueChannel));
                        g.FillRectangle(filler, currentX, currentY, newWidth, newHeight);
                        filler.Dispose();
                    }
                }
            }

            return copyBitmap;
        }

        /// <summary>
        /// With a gallery and a preview, draws the preview sharp once it is ready and pixelated
        /// while a new download runs. Otherwise draws a grey box with a black border and the
        /// centred draw icon.
        /// </summary>
        public override void Draw(Graphics graf, int xi, int yi, int wi, int hi)
        {
            var snappyShot = m_snappyShot;
            if (CurrentPhotogallery != null && snappyShot != null)
            {
                if (m_snappyShotIsReady)
                {
                    graf.DrawImage(snappyShot, xi, yi, wi, hi);
                }
                else
                {
                    graf.DrawImage(PixelateImage(ref snappyShot), xi, yi, wi, hi);
                }
            }
            else
            {
                var bgBrush = new SolidBrush(Color.FromArgb(255, 200, 200, 200));
                graf.FillRectangle(bgBrush, xi, yi, wi, hi);
                graf.DrawRectangle(Pens.Black, xi, yi, wi - 1, hi - 1);

                // Center image
                var imgWidth = Convert.ToInt32((m_objectwrp.w - m_bmpDraw.Width) / 2.0 + .5);
                var imgHeight = Convert.ToInt32((m_objectwrp.h - m_bmpDraw.Height) / 2.0 + .5);
                graf.DrawImage(m_bmpDraw, xi + imgWidth, yi + imgHeight);
            }
        }

        /// <summary>
        /// Draws the preview in a rectangle fitted into the thumbnail area from the object's width
        /// and height, returned through the four ref values; without a preview it stretches the
        /// static thumbnail icon over the whole area.
        /// </summary>
        public override void DrawThumbnail(Graphics graf, int wi, int hi)
        {
            var snappyShot = m_snappyShot;
            if (snappyShot != null)
            {
                int newImage_start_x = 0;
                int newImage_start_y = 0;
                int newImage_width = 0;
                int newImage_height = 0;

                VBHelpers.GetBestFitRect(m_objectwrp.w, m_objectwrp.h,
                    wi, hi,
                    ref newImage_start_x, ref newImage_start_y, ref newImage_width, ref newImage_height);

                graf.DrawImage(snappyShot, newImage_start_x, newImage_start_y, newImage_width, newImage_height);
            }
            else if (m_bmpThumbnail != null)
            {
                graf.DrawImage(m_bmpThumbnail, 0, 0, wi, hi);
            }
        }

        /// <summary>
        /// Renders Draw into a 32-bit ARGB bitmap of the object's size, exports it as a temporary
        /// PNG, then passes the final and temporary paths to OptimiseFileCompare and returns its
        /// result; any exception gives an empty string.
        /// </summary>
        public string GetBidonImagePathForHTML()
        {
            string result = "";
            string relPath = "";
            FileInfo finfo = null;
            string path = "";
            string path2 = "";

            m_kernel.GetCurrentHTMLName(out path);
            finfo = new FileInfo(path);
            Directory.CreateDirectory(finfo.DirectoryName + "\\images");
            // For a page C:\site\index.html and object Gallery1 this gives
            // C:\site\images\index_Gallery1.png, with the temporary file named
            // index_Gallery1tmp.png.
            path = finfo.DirectoryName + "\\images\\" + finfo.Name.Substring(0, finfo.Name.Length - finfo.Extension.Length) + "_" + m_objectwrp.objectname + ".png";
            path2 = finfo.DirectoryName + "\\images\\" + finfo.Name.Substring(0, finfo.Name.Length - finfo.Extension.Length) + "_" + m_objectwrp.objectname + "tmp.png";

            relPath = m_kernel.FileToRelatifPathWeb(path);
            try
            {
                var w = this.m_objectwrp.w;
                var h = this.m_objectwrp.h;
                CBmp bmp = new CBmp(w, h, PixelFormat.Format32bppArgb);
                var g = bmp.GetGraphics();

                this.Draw(g, 0, 0, w, h);
                bmp.Export(path2.Replace('\\', Path.DirectorySeparatorChar), ImageFormat.Png);
                bmp.Clear();
                bmp = null;

                result = m_vbh.OptimiseFileCompare(m_kernel, path, path2);
            }
            catch (Exception)
            {
                result = "";
            }

            return result;
        }

        /// <summary>
        /// Appends a rule that makes the object's iframe fill its div with a transparent
        /// background, e.g. "#Gallery1 .photogallery-container{height: 100%; width: 100%;
        /// background: transparent;}".
        /// </summary>
        public string BuildCSSString(string strCSSObj)
        {
            strCSSObj += "#" + ObjectName + " .photogallery-container{height: 100%; "
                + "width: 100%; "
                + "background: transparent;}";
            return strCSSObj;
        }

        public override bool ExportCSSObject(KernFileIO.KernFileIO fio, string strCSSObj, string strCSSFrame, string userid, int zindex, bool visible, int x, int y, int w, int h)
        {
            strCSSObj = BuildCSSString(strCSSObj);
            fio.WriteString(strCSSObj);
            return true;
        }

        /// <summary>
        /// Wraps the content in a div carrying the object name as id. With a gallery, an iframe
        /// loads the selected album's preview route, or the gallery's when no album is selected;
        /// without one, an img shows the rendered placeholder PNG.
        /// </summary>
        public string BuildHTMLString()
        {
            m_kernel.GetObjectFromName(m_kernel.GetPageObjectName(), out var webobj);
            string ResLang = ((dynamic)webobj).WebResLang;

            string strHTMLObj = "<div id='" + ObjectName + "'>";

            if (CurrentPhotogallery != null)
            {
                HttpsString previewRoute = CurrentPhotogallery.SelectedAlbum != null ? CurrentPhotogallery.SelectedAlbum.route.preview : CurrentPhotogallery.route.preview;
                // A hidden albums button is passed to the preview page as albumsButtonVisible=0 in
                // the query string.
                if (!CurrentPhotogallery.AlbumsButtonVisible) previewRoute += "?albumsButtonVisible=0";
                strHTMLObj += "<iframe src='" + previewRoute + "' class='photogallery-container' frameborder='0' allowTransparency='true'></iframe>";
            }
            else
            {
                var relPath = GetBidonImagePathForHTML();
                strHTMLObj += "<img src='" + relPath + "'/>";
            }

            strHTMLObj += "</div>";
            return strHTMLObj;
        }

        public override bool ExportHTMLLayoutObjectPre(KernFileIO.KernFileIO fio, string strFrameStart, string strFrameEnd, string alt, string userid, ref int tab)
        {
            fio.WriteString(BuildHTMLString());
            return true;
        }

        /// <summary>
        /// On mobile the base parameters are written as they are; otherwise they are wrapped in an
        /// LMDiv call stored in the next LMObjects slot.
        /// </summary>
        public override bool ExportToDHTML(KernFileIO.KernFileIO fio, string userid, string strBaseParam)
        {
            if (LMWebCreatorCommon.Context.CoreCtx.IsMobile)
            {
                fio.WriteString(strBaseParam);
            }
            else
            {
                fio.WriteString("LMObjects[objindex++] = LMDiv(" + strBaseParam + ");");
            }
            return true;
        }

        public override string GetPresetName()
        {
            return m_ResMan.GetString("RES_ABRVNAME");
        }

        public override object GetPropertyClass() => m_netcomclass;

        /// <summary>
        /// One tab control per dll name is cached in m_tabelems; later calls reuse it and re-point
        /// it at this object with Reset instead of building a new one.
        /// </summary>
        public override void ShowTabElement(TabPage tab)
        {
            TabServicePhotogallery ctrlTab = null;
            if (!m_tabelems.ContainsKey(m_objectwrp.dllname))
            {
                ctrlTab = new TabServicePhotogallery(this, m_objectwrp);
                ctrlTab.BackColor = Color.FromKnownColor(KnownColor.Control);
                ctrlTab.ForeColor = Color.FromKnownColor(KnownColor.WindowText);
                ctrlTab.Dock = DockStyle.Fill;
                ctrlTab.Init();
                m_tabelems.Add(m_objectwrp.dllname, ctrlTab);
            }
            else
            {
                ctrlTab = (TabServicePhotogallery)m_tabelems[m_objectwrp.dllname];
                ctrlTab.Reset(this, m_objectwrp);
            }
            tab.Controls.Add(ctrlTab);
        }

        public override void SetTabOptions(object tab)
        {
            ((dynamic)tab).Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"));
            ((dynamic)tab).Visible = true;
        }

        /// <summary>
        /// Copies the gallery by a JSON round trip, so the two objects do not share Photogallery
        /// instances; obj must be an OBJServicePhotogallery, otherwise the null cast result throws
        /// on access.
        /// </summary>
        public override void CopyFrom(CLMManageObject obj)
        {
            var photoObject = obj as OBJServicePhotogallery;

            var serialized = JsonConvert.SerializeObject(photoObject.CurrentPhotogallery);

            CurrentPhotogallery = JsonConvert.DeserializeObject<Photogallery>(serialized);
        }

        /// <summary>
        /// Both mobile and desktop start at 250×250.
        /// </summary>
        public override void GetDefaultWH(ref int w, ref int h)
        {
            if (LMWebCreatorCommon.Context.CoreCtx.IsMobile)
            {
                w = 250;
                h = 250;
            }
            else
            {
                w = 250;
                h = 250;
            }
        }

        public override int WantLink()
        {
            return 0;
        }

        public override bool WantDefaultMouseEvents()
        {
            return false;
        }

        public override bool WantDefaultVisualActions()
        {
            return true;
        }

        public override bool WantDefaultControlBarActions()
        {
            return false;
        }

        public override void SetTabActions(object tab)
        {
            ((dynamic)tab).Visible = false;
        }

        public override void SetTabPosition(object tab)
        {
            ((dynamic)tab).InitTP(m_objectwrp, true, true, true, false, false, true, true, true, true);
            ((dynamic)tab).Visible = true;
        }

        private System.ComponentModel.BackgroundWorker bgWorkerGetSnappyShot;

        /// <summary>
        /// Runs on the worker thread: it flags the download, builds the preview URL and decodes the
        /// downloaded bytes into a Bitmap. Any failure, including no gallery being set, clears the
        /// preview and parks the old one for disposal. Either way the kernel is then asked to
        /// reflect a property change, ignoring errors; after a success the loading flag stays set
        /// until RunWorkerCompleted.
        /// </summary>
        private void bgWorkerGetSnappyShot_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            // Does the http request to services and update the current object
            try
            {
                m_isLoadinSnappyShot = true;
                m_snappyShotIsReady = false;

                var url = getPhotogallerySnappyShotUrl();

                var wc = new WebClient();
                m_snappyShot = (Bitmap)Image.FromStream(new System.IO.MemoryStream(wc.DownloadData(url)));
                m_snappyShotIsReady = true;
            }
            catch (Exception exception)
            {
                m_isLoadinSnappyShot = false;
                if (m_snappyShot != null)
                {
                    m_snappyShotToDispose = m_snappyShot;
                }
                m_snappyShot = null;
                m_snappyShotIsReady = false;
            }
            try
            {
                if (m_objectwrp != null)
                {
                    m_kernel?.ReflectPropertyChange(m_objectwrp?.objectname);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Runs after DoWork: it disposes a parked preview, clears the loading flag and asks the
        /// kernel to reflect a size change so the resize handles from GetAnchorFlags are re-read.
        /// </summary>
        private void bgWorkerGetSnappyShot_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            if (m_snappyShotToDispose != null)
            {
                m_snappyShotToDispose.Dispose();
                m_snappyShotToDispose = null;
            }
            // Signal change to model control
            if (m_objectwrp == null) return;
            try
            {
                m_isLoadinSnappyShot = false;
                m_kernel.ReflectSizeChange(m_objectwrp.objectname);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Builds the image URL of the selected album, or of the gallery, sized to the object: a
        /// 250×250 object with the albums button visible gives
        /// "?width=250px&amp;height=250px&amp;quality=0&amp;albumsButtonVisible=1" after the route.
        /// Throws when no gallery is set, which DoWork catches.
        /// </summary>
        private string getPhotogallerySnappyShotUrl()
        {
            if (CurrentPhotogallery == null) throw new Exception("CurrentPhotogallery is null");

            var sourceUrl = CurrentPhotogallery.SelectedAlbum != null ? CurrentPhotogallery.SelectedAlbum.route.image : CurrentPhotogallery.route.image;

            return $"{sourceUrl}?width={m_objectwrp.w.ToString()}px&height={m_objectwrp.h.ToString()}px&quality=0&albumsButtonVisible={Convert.ToInt32(CurrentPhotogallery.AlbumsButtonVisible)}";
        }

        /// <summary>
        /// Falls back to the default edit route when no gallery is set or the chosen route has a
        /// blank edit address; otherwise the access token is added first and the locale second.
        /// </summary>
        public string getInstancesEditURL()
        {
            if (CurrentPhotogallery == null) return WebService.GetDefaultEditRoute();

            var route = CurrentPhotogallery.SelectedAlbum != null ? CurrentPhotogallery.SelectedAlbum.route : CurrentPhotogallery.route;

            if (string.IsNullOrWhiteSpace(route.edit))
            {
                return WebService.GetDefaultEditRoute();
            }

            return WebService.InjectLocale(WebService.InjectAccessToken(route.edit));
        }

        /// <summary>
        /// Starts fetching the preview snapshot in the background
        /// </summary>
        public override void ReGenerate()
        {
            if (m_kernel == null || m_objectwrp == null) return;

            // A request made while a download is running is dropped, so size or album changes made
            // meanwhile are only fetched on a later call.
            if (!bgWorkerGetSnappyShot.IsBusy)
            {
                bgWorkerGetSnappyShot.RunWorkerAsync();
            }
        }

        /// <summary>
        /// Moving is always allowed and proportions are never forced; the four resize sides are
        /// disabled while a preview download is running.
        /// </summary>
        public override void GetAnchorFlags
          (
          ref bool bMove,
          ref bool bForceProportional,
          ref bool bLeft,
          ref bool bTop,
          ref bool bRight,
          ref bool bBottom
          )
        {
            bMove = true;
            bForceProportional = false;
            bLeft = !m_isLoadinSnappyShot;
            bTop = !m_isLoadinSnappyShot;
            bRight = !m_isLoadinSnappyShot;
            bBottom = !m_isLoadinSnappyShot;
        }

        public override bool WantAdvancedVisualActions()
        {
            return true;
        }

        /// <summary>
        /// Applies ids from the property bag after the base class: a gallery id replaces the
        /// current one, an album id replaces the selected album's id, and the absence of an album
        /// id clears the album selection so the gallery route is used. Any exception is swallowed,
        /// keeping changes already made, so a gallery id may be applied even when the album step
        /// throws.
        /// </summary>
        protected override void ApplyPropertyBagToObject(ref LitJson.JsonData jsonDataContent)
        {
            base.ApplyPropertyBagToObject(ref jsonDataContent);

            try
            {
                if (jsonDataContent.ContainsKey("PhotoGalleryId"))
                {
                    CurrentPhotogallery.id = Convert.ToInt32(jsonDataContent["PhotoGalleryId"].ToString());
                }

                if (jsonDataContent.ContainsKey("PhotoGalleryAlbumId"))
                {
                    CurrentPhotogallery.SelectedAlbum.id = Convert.ToInt32(jsonDataContent["PhotoGalleryAlbumId"].ToString());
                }
                else
                {
                    CurrentPhotogallery.SelectedAlbum = null;
                }
            }
            catch (Exception ex)
            {
            }
        }
    }
}
