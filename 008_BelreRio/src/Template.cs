/*
 * Records that pair projects with templates, a small set of page background settings, and a TCData
 * bundle holding palettes, structures and templates.
 */
using Newtonsoft.Json;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;

namespace BelreRio
{
    public class Template
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public int ProjetID { get; set; }


        [JsonIgnore]
        public virtual Projet Projet { get; set; }


        public string GetImageDefault()
        {
            return "/Content/img/templates/default.png";
        }

        /// <summary>
        /// Builds the thumbnail path from ProjetID: 7 gives /projects/7/thumbnail.png.
        /// </summary>
        public string GetImgPath()
        {
            return string.Format("/projects/{0}/thumbnail.png", this.ProjetID);
        }

    }

    /// <summary>
    /// Pairs a project with a template by their two ID fields; both navigation properties are left
    /// out of JSON.
    /// </summary>
    public class TemplateInstance
    {
        public int ID { get; set; }
        public int ProjetID { get; set; }
        public int TemplateID { get; set; }


        [JsonIgnore]
        public virtual Projet Projet { get; set; }

        [JsonIgnore]
        public virtual Template Template { get; set; }


    }

    public class PageProperties
    {
        public string bgColor1 { get; set; }
        public string bgColor2 { get; set; }
        public string bgGradientOrientation { get; set; }
        public string bgImgSrc { get; set; }
    }

    /// <summary>
    /// Structures and Templates share the element type Template, and both carry a Column attribute
    /// naming ID with order 1.
    /// </summary>
    public class TCData
    {
        public int ID { get; set; }
        public virtual List<Palette> Palettes { get; set; }
        [Column("ID", Order = 1)]
        public virtual List<Template> Structures { get; set; }
        [Column("ID", Order = 1)]
        public virtual List<Template> Templates { get; set; }
    }
}
