/*
 * Implements a YouTube embed object for the page editor. Its settings live in one JSON object
 * (src, autoplay, loop, start, end, theme), which is saved and loaded as a single JSON string. In
 * the editor it draws a grey box with a centred bitmap. On export it writes a placeholder div, a
 * CSS rule and a script that builds a YT.Player once the YouTube player API is ready. Init must
 * run before the other members, since it sets the wrapper, kernel, resources and property class
 * and then resets the content to defaults; Load after it replaces that content.
 */
using System;
using System.Globalization;
using System.Text;

using System.Windows.Forms;
using System.Drawing;
using LitJson;

using LanneTec;
using KernelManageObject;
using LMWebCreatorCommon;
using Context = LMWebCreatorCommon.Context;

namespace LMYoutube
{
    public class OBJYoutube : CLMManageObject
    {
        /// <summary>
        /// Taken from the object wrapper in Init through GetKernel.
        /// </summary>
        private LMHypKernelWrp11.CLMKernel m_kernel;

        public YoutubePropertyClass m_netcomclass;

        public Bitmap m_bmpDraw;
        public Bitmap m_bmpThumbnail;
        private System.Resources.ResourceManager m_ResMan;
        /// <summary>
        /// Holds autoplay and theme as integers that match the enums below, loop as the string
        /// "false" or another value, and start and end as numbers.
        /// </summary>
        public LitJson.JsonData m_content;

        public VBHelpers m_vbh = new VBHelpers();

        /// <summary>
        /// Discards any existing content, so calling this after Load loses the loaded settings;
        /// Init calls it as its last step.
        /// </summary>
        public void InitializeContent()
        {
            m_content = new JsonData();

            m_content["src"] = "https://www.youtube.com/watch?v=5nQ6Nnwj2mg";
            m_content["autoplay"] = 0;
            m_content["loop"] = "false";
            m_content["start"] = 0;
            m_content["end"] = 0;
            m_content["theme"] = 0;
        }

        private enum AUTOPLAY
        {
            NO = 0,
            YES = 1
        };

        private enum THEME
        {
            DARK = 0,
            LIGHT = 1
        };

        public override void Init(Object objet)
        {
            m_ResMan = new System.Resources.ResourceManager("LMYoutube.strings", this.GetType().Assembly);
            // Must be stored first, because the m_objectwrp property reads this field and the
            // GetKernel call just below goes through it.
            m_privateobjectwrp = objet;

            // The starting value only fills the out argument's slot; GetKernel overwrites it.
            Object obj = m_kernel;
            m_objectwrp.GetKernel(out obj);
            m_kernel = (LMHypKernelWrp11.CLMKernel)obj;

            m_netcomclass = new YoutubePropertyClass(m_objectwrp, this);

            m_bmpDraw = m_ResMan.GetObject("ImageDraw") as System.Drawing.Bitmap;
            m_bmpThumbnail = m_ResMan.GetObject("ImageThumbnail") as System.Drawing.Bitmap;
            m_bmpThumbnail.MakeTransparent(Color.Magenta);

            SupportsApparition = true;

            // On mobile the object floats at full width, with 3-unit top and bottom margins and no
            // side margins.
            if (Context.CoreCtx.IsMobile)
            {
                m_objectwrp.floating = 1;
                m_objectwrp.IsFullWidth = 1;
                m_objectwrp.margin_top = 3;
                m_objectwrp.margin_bottom = 3;
                m_objectwrp.margin_left = 0;
                m_objectwrp.margin_right = 0;
            }

            InitializeContent();
		}

        public override string ObjectName
        {
            // Returns an empty name when no wrapper is set; this name becomes the element id and
            // part of the JavaScript variable names on export.
            get { return (m_objectwrp == null) ? "" : m_objectwrp.objectname; }
        }
        
        public LMHypKernelWrp11.CLMObject m_objectwrp
        {
            get
            {
                // The "as" cast gives null when the stored object is not a CLMObject.
                LMHypKernelWrp11.CLMObject obj = m_privateobjectwrp as LMHypKernelWrp11.CLMObject;
                return obj;
            }
        }

        /// <summary>
        /// Reads back the single string written by Save; if either the read or the parse throws,
        /// m_content keeps its previous value and the method returns false.
        /// </summary>
        public override bool Load(KernFileIO.KernFileIO fio)
        {
            try
            {
                string strJsObj = "";
                fio.LoadStringW(ref strJsObj);
                m_content = JsonMapper.ToObject(strJsObj);
            }
            catch
            {
                return false;
            }

            return true;
        }
        
        public override string SetPageMarkerTag()
        {
            string strSrtRet = "Youtube {";
            return strSrtRet;
        }

        public override bool Save(KernFileIO.KernFileIO fio)
        {
            string strJsObj = JsonMapper.ToJson(m_content);
            fio.WriteString(strJsObj);

            return true;
        }

        public override void Draw(Graphics graf, int xi, int yi, int wi, int hi)
        {
            graf.FillRectangle(new SolidBrush(Color.FromArgb(255, 200, 200, 200)), xi, yi, wi, hi);
            graf.DrawRectangle(Pens.Black, xi, yi, wi - 1, hi - 1);

            // Centres the bitmap on the object's own width and height from the wrapper, rounding
            // half up: w=250 and a 65-pixel bitmap give 185/2.0+0.5=93.
            int thumb_xi = Convert.ToInt32((m_objectwrp.w - m_bmpDraw.Width) / 2.0 + 0.5);
            int thumb_yi = Convert.ToInt32((m_objectwrp.h - m_bmpDraw.Height) / 2.0 + 0.5);
            
            graf.DrawImage(m_bmpDraw, xi + thumb_xi, yi + thumb_yi);
        }

        public override void DrawThumbnail(Graphics graf, int wi, int hi)
        {
            graf.DrawImage(m_bmpThumbnail, 0, 0, wi, hi);
        }

        private string getAutoplayConfig()
        {
            string autoplay = "false";

            try
            {
                // A missing key or a non-integer value throws, and the catch leaves the default,
                // so only the integer 1 gives "true".
                if ((int)m_content["autoplay"] == (int)AUTOPLAY.YES)
                {
                    autoplay = "true";
                }
            }
            catch
            {
            }

            return autoplay;
        }

        private string getThemeConfig()
        {
            string theme = "dark";

            try
            {
                // As with autoplay, only the integer 1 selects "light"; anything else, including a
                // read failure, stays "dark".
                if ((int)m_content["theme"] == (int)THEME.LIGHT)
                {
                    theme = "light";
                }
            }
            catch
            {
            }

            return theme;
        }

        private string getTimeConfig(string key)
        {
            try
            {
                // Start and end are read through their text form.
                string raw = m_content[key].ToString().Trim();
                double value;
                // Parsing uses the invariant culture and rejects NaN and infinity, so "12.5" is
                // returned as "12.5", while "abc", a missing key or any failure yields "0".
                if (double.TryParse(raw, NumberStyles.Float, CultureInfo.InvariantCulture, out value)
                    && !double.IsNaN(value) && !double.IsInfinity(value))
                {
                    return value.ToString(CultureInfo.InvariantCulture);
                }
            }
            catch
            {
            }

            return "0";
        }

        private static string encodeJsString(string value)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in value ?? "")
            {
                if (c == '\\' || c == '\'' || c == '"' || c == '<' || c == '>' || c == '&' || c < 0x20 || c == '\u2028' || c == '\u2029')
                {
                    sb.Append("\\u").Append(((int)c).ToString("x4"));
                }
                else
                {
                    sb.Append(c);
                }
            }
            return sb.ToString();
        }

        public override bool ExportCSSObject(KernFileIO.KernFileIO fio, string strCSSObj, string strCSSFrame, string userid, int zindex, bool visible, int x, int y, int w, int h)
        {
            // Appends a rule that makes the player element fill the object's frame.
            strCSSObj = strCSSObj + " .youtube-player{ width:100%; height:100%; }";
            fio.WriteString(strCSSObj);
            return true;
        }

        public string BuildHTMLString()
        {
            string tag = "<div id='" + ObjectName + "'>";
            // This id must match the target that ExportToDHTML passes to YT.Player.
            tag += "<div id='" + ObjectName + "_youtube_iframe' class='youtube-player'></div>";
            tag += "</div>";
            return tag; 
        }
        
        public override bool ExportHTMLLayoutObjectPre(KernFileIO.KernFileIO fio, string strFrameStart, string strFrameEnd, string alt, string userid, ref int tab)
        {
            fio.WriteString(BuildHTMLString());
            return true;
        }

        /**
         * DHTML
         * 0 no-autoplay
         * 1 autoplay
         */
		public override bool ExportToDHTML(KernFileIO.KernFileIO fio, string userid, string strBaseParam)
		{ 
            string script = "";

            // The video id is the text after the first "v=" in the address, up to a further
            // parameter's "&". An address without "v=" leaves the id undefined.
            script += "var video_id_" + ObjectName + " = '" + encodeJsString(m_content["src"].ToString()) + "'.split('v=')[1];";
            // For "...watch?v=abc&t=5" the split gives "abc&t=5", and this step cuts it down to
            // "abc".
            script += "if (video_id_" + ObjectName + ") video_id_" + ObjectName + " = video_id_" + ObjectName + ".split('&')[0];";
            // Only the first exported object finds the array undefined; it injects the player API
            // script once and creates the shared global queue.
            script += "if (typeof(onYouTubePlayerAPIReady_array) === 'undefined') { var tag = document.createElement('script'); tag.src = 'https://www.youtube.com/player_api'; var firstScriptTag = document.getElementsByTagName('script')[0]; firstScriptTag.parentNode.insertBefore(tag, firstScriptTag); onYouTubePlayerAPIReady_array = [];}";
            // Each object queues its player constructor as a string of code. When loop is anything
            // but "false", it sets loop to 1 and passes the same video id as the playlist.
            script += "onYouTubePlayerAPIReady_array.push(\"player_" + ObjectName + " = new YT.Player('" + ObjectName + "_youtube_iframe', {videoId: video_id_" + ObjectName + ", playerVars: {autoplay: " + getAutoplayConfig() + ", loop: " + (((string)m_content["loop"] == "false") ? "0" : "1") + (((string)m_content["loop"] == "false") ? "" : String.Concat(", playlist:video_id_", ObjectName)) + ", start: " + getTimeConfig("start") + ", end: " + getTimeConfig("end") + ", theme: '" + getThemeConfig() + "', rel:0}});\");";
            // Each object reassigns the global callback, but every version evaluates the whole
            // queue, so the last assignment still builds every player.
            script += "onYouTubePlayerAPIReady = function() { for (var i=0; i<onYouTubePlayerAPIReady_array.length; i++) {eval(onYouTubePlayerAPIReady_array[i]);}};";

            fio.WriteString(script);
            return true;
		}

		public override string GetPresetName()
		{
			// Returns the localized abbreviated name from the strings resource.
			return m_ResMan.GetString("RES_ABRVNAME");
		}

        public override Object GetPropertyClass()
        {
            Object obj = m_netcomclass;
            return obj;
        }

        public override void ShowTabElement(TabPage tab)
        {

            TabYoutube panel = null;
            // One panel per dll name is cached in a static dictionary. The first request creates
            // and initialises it; later requests Reset it to bind to this object.
            if (!CLMManageObject.m_tabelems.ContainsKey(m_objectwrp.dllname))
            {
                panel = new TabYoutube(this, m_objectwrp);
                panel.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control);
                panel.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText);
                panel.Dock = System.Windows.Forms.DockStyle.Fill;
                panel.Init();
                CLMManageObject.m_tabelems.Add(m_objectwrp.dllname, panel);
            }
            else
            {
                panel = (TabYoutube)CLMManageObject.m_tabelems[m_objectwrp.dllname];
                panel.Reset(this, m_objectwrp);
            }
            tab.Controls.Add(panel);
        }

        public override void SetTabOptions(Object tab)
        {
            dynamic dTab = tab;
            dTab.Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"));

            dynamic tabname = tab;
            tabname.Visible = true;
        }

        /// <summary>
        /// The argument is expected to be an OBJYoutube. Its content is copied through a JSON round
        /// trip, so the two objects do not share one JsonData.
        /// </summary>
        public override void CopyFrom(KernelManageObject.CLMManageObject obj)
        {
            OBJYoutube pvec = obj as OBJYoutube;

            string strJsObj = JsonMapper.ToJson(pvec.m_content);
            m_content = JsonMapper.ToObject(strJsObj);
        }

        public override void GetDefaultWH(ref int w, ref int h)
        {
            // Both branches give the same 250 by 250 default.
            if (Context.CoreCtx.IsMobile)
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

        public override Int32 WantLink()
        {
            Int32 want = 0;
            return want;
        }

        public override Boolean WantDefaultMouseEvents() { return false; }
        public override Boolean WantDefaultVisualActions() { return true; }
        public override Boolean WantDefaultControlBarActions() { return false; }
        public override void SetTabActions(object tab)
        {
            dynamic tabname = tab;
            tabname.Visible = false;
        }

        public override void SetTabPosition(Object tab)
        {
            dynamic dTab = tab;
            dTab.InitTP(m_objectwrp, true, true, true, false, false, true, true, true, true);

            dynamic tabname = tab;
            tabname.Visible = true;
        }
       
        /// <summary>
        /// Maps the property bag keys vidSrc, startTime, endTime and autoplay onto the content in
        /// that order, skipping empty values. If int.Parse fails, the catch stops the remaining
        /// keys but keeps those already applied: a startTime of "12.5" leaves the new src in place
        /// but applies neither endTime nor autoplay.
        /// </summary>
        protected override void ApplyPropertyBagToObject(ref JsonData jsonDataContent)
        {
            base.ApplyPropertyBagToObject(ref jsonDataContent);

            try {

                //src
                if (jsonDataContent.ContainsKey("vidSrc") && jsonDataContent["vidSrc"].ToString() != "")
                {
                    m_content["src"] = jsonDataContent["vidSrc"].ToString();
                }

                //startTime
                if (jsonDataContent.ContainsKey("startTime") && jsonDataContent["startTime"].ToString() != "")
                {
                    m_content["start"] = int.Parse(jsonDataContent["startTime"].ToString());
                }

                //endTime
                if (jsonDataContent.ContainsKey("endTime") && jsonDataContent["endTime"].ToString() != "")
                {
                    m_content["end"] = int.Parse(jsonDataContent["endTime"].ToString());
                }

                //autoplay
                if (jsonDataContent.ContainsKey("autoplay") && jsonDataContent["autoplay"].ToString() != "")
                {
                    m_content["autoplay"] = int.Parse(jsonDataContent["autoplay"].ToString());
                }

            }
            catch (Exception)
            {
            }

        }

    }
}
