using LanneTec;
using LMServicePhotogallery.WebService;

namespace LMServicePhotogallery
{
    // The fields of OBJServicePhotogallery that its other part uses and does not declare.
    public partial class OBJServicePhotogallery
    {
        /// <summary>The gallery service of the signed-in account, made in Init.</summary>
        public PhotogalleryWebService WebService;

        private readonly VBHelpers m_vbh;
    }
}
