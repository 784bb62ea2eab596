/*
 * Wraps the model objects for the combo boxes' data binding. Each wrapper exposes ID and Name from
 * its Album or Photogallery, and GetModel hands back the same instance it was built with, so
 * changes made through it reach the wrapped object.
 */
namespace LMServicePhotogallery.ViewModel
{
    public class AlbumViewModel
    {
        Model.Album album;

        public AlbumViewModel(Model.Album album)
        {
            this.album = album;
        }

        public int ID 
        {
            get { return album.id; }
        }

        public string Name 
        {
            get { return album.name; }
        }

        public LMServicePhotogallery.Model.Album GetModel()
        {
            return album;
        }
    }

    public class PhotogalleryViewModel
    {
        Model.Photogallery photogallery;

        public PhotogalleryViewModel(Model.Photogallery photogallery)
        {
            this.photogallery = photogallery;
        }

        public int ID 
        {
            get { return photogallery.id; }
        }

        public string Name
        {
            get { return photogallery.name; }
        }

        public LMServicePhotogallery.Model.Photogallery GetModel()
        {
            return photogallery;
        }
    }

}
