// Stand-in for the ArcGIS Mobile library (ESRI.ArcGIS.Mobile.CatalogServices): the catalog of an
// online ArcGIS server. Written from the callers in NORMENIA. No online server can be reached
// by this stand-in: every request completes with an error (a WebException), which the callers
// handle.
using System;
using System.Collections.Generic;
using System.Net;
using System.Threading;

namespace ESRI.ArcGIS.Mobile.CatalogServices
{
    public class AsyncRequestCompletedEventArgs<T> : EventArgs
    {
        public AsyncRequestCompletedEventArgs(T result, Exception error) { Result = result; Error = error; }
        public T Result { get; }
        public Exception Error { get; }

        internal static AsyncRequestCompletedEventArgs<T> Failed(string url) =>
            new AsyncRequestCompletedEventArgs<T>(default(T), new WebException("The server " + url + " cannot be reached: no online service is available.", WebExceptionStatus.ConnectFailure));
    }

    public class TokenCredential
    {
        public TokenCredential(string userName, string password) { UserName = userName; Password = password; }
        public string UserName { get; }
        public string Password { get; }
    }

    public class ServiceInfo
    {
        public string Name { get; set; }
        public string Url { get; set; }
    }

    public class ServiceFolder
    {
        public List<ServiceInfo> Services { get; } = new List<ServiceInfo>();
    }

    public class ServerCatalog
    {
        readonly SynchronizationContext _context = SynchronizationContext.Current;

        public ServerCatalog(string url) { Url = url; }

        public string Url { get; }
        public TokenCredential TokenCredential { get; set; }
        public ICredentials Credentials { get; set; }

        public event EventHandler<AsyncRequestCompletedEventArgs<ServiceFolder>> GetServicesInfoAsyncCompleted;

        public void GetServicesInfoAsync()
        {
            var e = AsyncRequestCompletedEventArgs<ServiceFolder>.Failed(Url);
            if (_context != null) _context.Post(_ => GetServicesInfoAsyncCompleted?.Invoke(this, e), null);
            else GetServicesInfoAsyncCompleted?.Invoke(this, e);
        }
    }
}
