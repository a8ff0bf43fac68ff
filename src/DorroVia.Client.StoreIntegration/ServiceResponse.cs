using System;

namespace DorroVia.Client.StoreIntegration
{
    [Serializable]
    public class ServiceResponse : IServiceResponse
    {
        private string m_replyContents;
        private string m_failReason;

        #region "Interface Implementation"

        /// <summary>
        /// XML formatted document chill
        /// </summary>
        public string ReplyContents
        {
            get { return m_replyContents; }
            set { m_replyContents = value; }
        }

        /// <summary>
        /// In the case of some kind of failure, should provide a reason / status
        /// </summary>
        public string FailReason
        {
            get { return m_failReason; }
            set { m_failReason = value; }
        }

        #endregion
    }
}
