namespace Host
{
    public static partial class PageObjects
    {
        private static readonly Entry s_photogallery = Register("Photo gallery", "LMServicePhotogallery.DLL", () => new LMServicePhotogallery.OBJServicePhotogallery());
    }
}
