using System.Collections.Generic;
using KernelManageObject;

namespace LMServicePhotogallery.Model
{
    public class Route
    {
        public HttpsString edit { get; set; } = null;
        public HttpsString preview { get; set; } = null;
        public HttpsString image { get; set; } = null;
        public string pageLang { get; set; }
    }

    /// <summary>
    /// JSON model of a gallery as returned by the service list.
    /// </summary>
    public class Photogallery
    {
        public Photogallery()
        {
            // Route is never null for a new instance; AlbumsButtonVisible defaults to true because
            // the service does not send it.
            route = new Route();
            //Propriété non portée par le serveur mais utilisé dans l'objet en JS
            AlbumsButtonVisible = true;
        }

         // ID de l'instance
        public int id { get; set; }
        // Nom de l'instance
        public string name { get; set; }
        // _ID de l'album par défaut
        public int defaultAlbumId { get; set; }
        // Propriété non portée par le serveur mais utilisé dans l'objet en JS
        public bool AlbumsButtonVisible { get; set; }
        // albumId à utiliser comme source pour la galerie
        public Album SelectedAlbum { get; set; } = null;
        // Listes de tous les albums
        public List<Album> albums { get; set; }

        // Route vers le service et le front office
        public Route route { get; set; }

    }

    public class Album
    {
        public int id { get; set; }
        public string name { get; set; }

        // Route vers le service
        public Route route { get; set; }
    }
}
