/*
 * Holds a native handle alongside service and topic strings and an integer reference count, all as
 * plain read-write properties with no validation.
 */
using System;

namespace galteTo
{
    public class CDDEClnData
    {
        private IntPtr m_Handle;
        private string m_stService;
        private string m_sTopic;
        private int m_inRefCount;
        public IntPtr Handle { get => m_Handle; set => m_Handle = value; }
        public string Service { get => m_stService; set => m_stService = value; }
        public string Topic { get => m_sTopic; set => m_sTopic = value; }
        /// <summary>
        /// Nothing in this class changes the count; callers must set it themselves.
        /// </summary>
        public int RefCount { get => m_inRefCount; set => m_inRefCount = value; }
    }
}
