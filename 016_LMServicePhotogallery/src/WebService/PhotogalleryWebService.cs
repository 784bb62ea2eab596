/*
 * Talks to the photo-gallery web service through WebServicesManager. The service description is
 * fetched by name when first needed and kept in serviceJson, and its routes are combined with the
 * access token and language before use. GetPhotogalleries sends a GET to the list route and
 * deserializes the JSON reply into Photogallery objects.
 */
using System.Collections.Generic;
using LMServicePhotogallery.Model;
using LanneTec;
using Newtonsoft.Json;
using System.ComponentModel;

namespace LMServicePhotogallery.WebService
{
    public class PhotogalleryWebService : WebServicesManager
    {
        public PhotogalleryWebService(ref LMHypKernelWrp11.CLMKernel kernel) : base(ref kernel)
        {
        }

        /// <summary>
        /// Récupère la liste des photogalleries
        /// </summary>
        public List<Photogallery> GetPhotogalleries()
        {
            // Starts as an empty list, so a missing service description or an empty reply yields
            // no galleries rather than null.
            List<Photogallery> model = new List<Photogallery>();
            if (serviceJson is null)
                serviceJson = GetService(serviceName);
            if (serviceJson is object)
            {
                var response = WebRequestHelper.GetRequest(InjectPageLanguage(InjectAccessToken(serviceJson.route.list)));
                // if we get a response, then we probably have valid credentials. extract list
                if (!string.IsNullOrEmpty(response))
                {
                    model = JsonConvert.DeserializeObject<List<Photogallery>>(response);
                }
            }
            return model;
        }

        public string GetDefaultEditRoute()
        {
            if (serviceJson is null)
                serviceJson = GetService(serviceName);
            // Like GetPhotogalleries, a missing service description yields no route.
            if (serviceJson is null)
                return null;
            return InjectLocale(InjectAccessToken(serviceJson.route.edit));
        }


        /// <summary>
        /// Reloads the service description unconditionally, unlike the lazy checks above.
        /// </summary>
        void bgWorkerGetPhotogalleries_DoWork(object sender, DoWorkEventArgs e)
        {
            serviceJson = GetService(serviceName);
        }
    }
}
