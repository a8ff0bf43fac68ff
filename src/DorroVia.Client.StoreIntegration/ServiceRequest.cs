/*
 * A serializable holder for the request text. It is one of the two types the transport binder lets
 * BinaryFormatter rebuild from network bytes.
 */
using System;

namespace DorroVia.Client.StoreIntegration
{
    [Serializable]
    public class ServiceRequest : IServiceRequest
    {
        #region "Members"

        private string m_requestContents;

        #endregion

        #region "Interface Implementation"

        /// <summary>
        /// XML formatted document chill
        /// </summary>
        public string RequestContents
        {
            get { return m_requestContents; }
            set { m_requestContents = value; }
        }

        #endregion
    }
}
