/*
 * Sends HTTP requests to the MES server and returns the response body as text; LightArrayMesMethod
 * reaches it through the shared Instance, using PostWebRequest for JSON uploads and GetWebRequest
 * for queries. Each method holds its own lock, so POSTs run one at a time and GETs run one at a
 * time, but a GET may overlap a POST. Any exception is swallowed and reaches the caller only as an
 * empty string.
 */
using System;
using System.Text;
using System.IO;
using System.Net;

namespace MesLib
{
    public class LightArrayMes
    {
        #region 单例 线程锁
        private static LightArrayMes instance = null;
        private static readonly object _lock = new object();
        public static LightArrayMes Instance
        {
            get
            {
                // The unlocked check skips locking once the object exists; the second check inside
                // the lock stops two threads that both saw null from creating two instances.
                if (instance == null)
                {
                    lock (_lock)
                    {
                        if (instance == null)
                        {
                            instance = new LightArrayMes();
                        }
                    }
                }
                return instance;
            }
        }
        #endregion

        #region Post请求
        private readonly object _Postlock = new object();
        /// <summary>
        /// 发送Post请求
        /// </summary>
        /// <param name="postUrl">请求地址</param>
        /// <param name="paramData">请求内容</param>
        /// <param name="dataEncode">编码</param>
        /// <returns>响应内容，失败时为空</returns>
        public string PostWebRequest(string postUrl, string paramData, Encoding dataEncode)
        {
            // Only calls that share this object share this lock, which is why callers go through
            // Instance.
            lock (_Postlock)
            {
                string ret = string.Empty;
                try
                {
                    // ContentLength must count bytes, not characters: in UTF-8 one Chinese
                    // character takes three bytes, so a body with ten such characters needs
                    // thirty.
                    byte[] byteArray = dataEncode.GetBytes(paramData); //转化
                    HttpWebRequest webReq = (HttpWebRequest)WebRequest.Create(new Uri(postUrl));
                    webReq.Method = "POST";
                    webReq.ContentType = "application/json";
                    webReq.ContentLength = byteArray.Length;
                    using (Stream newStream = webReq.GetRequestStream())
                    {
                        newStream.Write(byteArray, 0, byteArray.Length);//写入参数
                    }
                    // GetResponse throws for an error status, so a 4xx or 5xx reply lands in the
                    // catch and the method returns an empty string instead of the error body.
                    using (HttpWebResponse response = (HttpWebResponse)webReq.GetResponse())
                    using (StreamReader sr = new StreamReader(response.GetResponseStream(), dataEncode))
                    {
                        ret = sr.ReadToEnd();
                    }
                }
                catch (Exception)
                {
                }
                return ret;
            }
        }

        #endregion

        #region Get请求
        private readonly object _GetLock = new object();
        /// <summary>
        /// 发送Get请求
        /// </summary>
        /// <param name="postUrl">请求地址</param>
        /// <returns>响应内容，失败时为空</returns>
        public string GetWebRequest(string postUrl)
        {
            try
            {
                lock (_GetLock)
                {
                    HttpWebRequest webRequest = (HttpWebRequest)WebRequest.Create(postUrl);
                    using (HttpWebResponse webResponse = (HttpWebResponse)webRequest.GetResponse())
                    using (StreamReader reader = new StreamReader(webResponse.GetResponseStream()))
                    {
                        // Returning here still disposes the response and reader and releases the
                        // lock before control leaves the method.
                        return reader.ReadToEnd();
                    }
                }
            }
            catch
            {
            }
            return "";
        }
        #endregion
    }
}
