/*
 * Describes one job request: a JobType names the operation and the other JobInfo properties carry
 * its inputs, such as palette colours, an object, a property name and value, or a parent id.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace BelreRio
{
    /// <summary>
    /// Operation codes numbered from JOB_NONE = 0 in declaration order. The last five lack the JOB_
    /// prefix but belong to the same enum, so their values continue on from JOB_SAVE_FONTS_DLL.
    /// </summary>
    public enum JobType
    {
        JOB_NONE,
        JOB_INIT_CONNECTION,
        JOB_SET_DOMAIN,
        JOB_SET_PALETTE,
        JOB_GET_PALETTE,
        JOB_ADD_OBJ,
        JOB_ADD_DEFAULT_PAGE,
        JOB_SET_OBJ_PROPERTY,
        JOB_SET_PROJECT_THEME,
        JOB_GET_ALL_PROJECTS,
        JOB_GET_PROJECT,
        JOB_GET_PRESETS,
        JOB_ADD_PRESET_OBJ,
        JOB_DELETE_PRESET,
        JOB_GET_TEMPLATES,
        JOB_GET_TEMPLATE_STRUCTURES,
        JOB_ADD_TEMPLATE_STRUCTURE,
        JOB_ADD_TEMPLATE,
        JOB_FORCE_SAVE,
        JOB_GET_PAGE_NAME,
        JOB_GET_WC8_VERSION,
        JOB_VERSION_WDLL,
        JOB_LAUNCH_WC8_UPDATE,
        JOB_GET_APPDATA_PATH,
        JOB_OPEN_PAG_FILE,
        JOB_CREATE_NEW_PROJECT,
        JOB_SAVE_TO_FILE,
        JOB_GET_RECENT_PROJECT,
        JOB_BROWSE_FOLDER,
        JOB_GET_USER_FONTS_PATH,
        JOB_EXIST_FONT,
        JOB_SAVE_FONTS_DLL,
        GET_PRESTATION,
        GET_USEPASSWORD,
        SET_PRESTATION,
        SET_USEPASSWORD,
        GET_PRESTATION_COOKIE
    }

    public class JobInfo
    {
        public JobType jobType { get; set; }

        public string token { get; set; }

        public List<PaletteColor> paletteColors { get; set; }

        public string dllName { get; set; }

        public int projetId { get; set; }

        public int? parentId { get; set; }
        public Objet obj { get; set; }
        public string property { get; set; }

        public string value { get; set; }

        /// <summary>
        /// Token and DLL name start as empty strings, so they can be compared without a null check;
        /// parent id and palette start as null.
        /// </summary>
        public JobInfo()
        {
            token = "";
            dllName = "";
            parentId = null;
            paletteColors = null;
        }
    }
}
