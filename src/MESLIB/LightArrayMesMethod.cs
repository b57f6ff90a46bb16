/*
 * Wraps each MES endpoint as one method. Upload methods serialize a request object with Newtonsoft
 * and send it through LightArrayMes.Instance.PostWebRequest as UTF-8 JSON; check and lookup
 * methods build a query URL by replacing placeholder text and call GetWebRequest. Every method
 * parses the reply text into a ReturnType and, when parsing throws, shows a modal message box
 * before returning. No state is kept between calls apart from the singleton and the base URL read
 * from configuration.
 */
using Newtonsoft.Json;
using System;
using System.Configuration;
using System.Text;
using System.Windows.Forms;

namespace MesLib
{
    /// <summary>
    /// One method per MES endpoint, all on the host that the appSettings key MesUrl names. Each
    /// returns null after a parse failure, or the parsed envelope, whose state must still be
    /// checked for 0.
    /// </summary>
    public class LightArrayMesMethod
    {
        #region 单例 线程锁
        private static LightArrayMesMethod instance;
        private static readonly object _lock = new object();
        public static LightArrayMesMethod Instance
        {
            get
            {
                // Every read of Instance takes the lock, even after the object already exists.
                lock (_lock)
                {
                    if (instance == null)
                    {
                        instance = new LightArrayMesMethod();
                    }
                }
                return instance;
            }
        }
        #endregion

        /// <summary>
        /// Read once when the class is first used, so a changed MesUrl setting takes effect only
        /// after the process restarts; when the key is absent the fixed fallback host is used. Each
        /// endpoint path below begins with a slash and is appended directly to this value.
        /// </summary>
        private static readonly string MesUrl = ConfigurationManager.AppSettings["MesUrl"] ?? "http://10.9.0.10:8082";

        #region Mes上料
        /// <summary>
        /// 上料信息上传
        /// </summary>
        public ReturnType SetLoadMaterial(FeedingType FeedingBody)
        {

            // Newtonsoft writes every public property under its exact name, including nulls, so
            // the JSON keys match FeedingType one for one.
            string jsonStr = JsonConvert.SerializeObject(FeedingBody);
            string url = MesUrl + "/SetLoadMaterial";
            // A network or HTTP failure comes back here as an empty string rather than as an
            // exception.
            string body = LightArrayMes.Instance.PostWebRequest(url, jsonStr, Encoding.UTF8);
            ReturnType returnType = null;
            try
            {
                // An empty body either deserializes to null or throws; both paths give the caller
                // null, but only a throw shows the message box.
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                // MessageBox.Show is modal, so the calling thread stops here until the operator
                // closes the dialog, even when the call came from a background thread.
                MessageBox.Show("接受上料Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        public ReturnType SetLoadMaterialByblanking(BlankingType BlankingBody)
        {
            // Same flow as SetLoadMaterial, with the two-field unload body, its own endpoint and
            // its own message text.
            string jsonStr = JsonConvert.SerializeObject(BlankingBody);
            string url = MesUrl + "/SetLoadMaterialByblanking";
            string body = LightArrayMes.Instance.PostWebRequest(url, jsonStr, Encoding.UTF8);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受下料Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        #endregion

        #region Mes登录
        /// <summary>
        /// 根据员工编号查询员工信息
        /// </summary>
        /// <param name="employee">员工信息</param>
        public ReturnType GetEmployee(string employee)
        {
            string url = MesUrl + "/Wise/Login/GetEmployee";
            // The employee string is posted exactly as given, not serialized, yet under the
            // application/json content type, so the caller must pass it already in the form the
            // endpoint parses.
            string body = LightArrayMes.Instance.PostWebRequest(url, employee, Encoding.UTF8);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受根据员工编号查询员工信息Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }

        //扫描工单
        public ReturnType GetWorkOrderInfr()
        {
            string url = MesUrl + "/GetWorkOrderInfr";
            // This query carries no parameters, so the server alone decides what comes back in
            // data.
            string body = LightArrayMes.Instance.GetWebRequest(url);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受获取工单信息Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        /// <summary>
        /// 判断物料是否在Mes
        /// </summary>
        /// <param name="MatCode">物料码</param>
        /// <param name="Workorder">工单</param>
        public ReturnType GetIsBOM(string MatCode, string Workorder)
        {
            // Values go in as given, with no URL encoding: for MatCode M01 and Workorder W9 the
            // query becomes ?MatCode=M01&workorder=W9.
            string url = MesUrl + "/GetIsBOM?MatCode=ParamOne&workorder=ParamTwo";
            // string.Replace with a null new value removes the placeholder, so a null MatCode
            // leaves MatCode= with an empty value.
            url = url.Replace("ParamOne", MatCode);
            url = url.Replace("ParamTwo", Workorder);
            string body = LightArrayMes.Instance.GetWebRequest(url);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受判断无料是否在Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        /// <summary>
        /// 获取生产线
        /// </summary>
        /// <param name="LineCode">线体编码</param>
        public ReturnType GetProductionLine(string LineCode)
        {
            string url = MesUrl + "/GetProductionLine?LineCode=LineInfo";
            // Same placeholder scheme with the token LineInfo: a LineCode of L2 gives
            // ?LineCode=L2.
            url=url.Replace("LineInfo", LineCode);
            string body = LightArrayMes.Instance.GetWebRequest(url);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);

            }
            catch
            {
                MessageBox.Show("接受获取生产线Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        #endregion

        #region Mes设备
        /// <summary>
        /// 请求设备信息
        /// </summary>
        /// <param name="EquipmentCode">设备编码</param>
        public ReturnType GetEquipmentInfr(string EquipmentCode)
        {
            string url = MesUrl + "/GetEquipmentInfr?EquipmentCode=EquipmentNum";
            // The token EquipmentNum is replaced by the equipment code as given, so EQ7 yields
            // ?EquipmentCode=EQ7.
            url = url.Replace("EquipmentNum", EquipmentCode);
            string body = LightArrayMes.Instance.GetWebRequest(url);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受请求设备信息Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        #endregion

        #region Mes锁附

        /// <summary>
        /// 前盖锁附站前检查
        /// </summary>
        /// <param name="FrontCoverCode">前盖码</param>
        public ReturnType CheckHitscrews(string FrontCoverCode)
        {
            string url = MesUrl + "/CheckHitscrews?FrontCoverCode=Param";
            // Replace acts on the whole URL string, configured base included, and changes every
            // occurrence of Param; for code FC001 the query ends ?FrontCoverCode=FC001.
            url = url.Replace("Param", FrontCoverCode);
            string body = LightArrayMes.Instance.GetWebRequest(url);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受前盖锁附站前检查Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }

        /// <summary>
        /// 锁附完成前盖离站
        /// </summary>
        /// <param name="setHitScrewType">锁附数据</param>
        public ReturnType SetHitscrews(SetHitScrewType setHitScrewType)
        {
            // Nothing here ties this upload to an earlier CheckHitscrews call; any order between
            // the check and the upload is left to the caller.
            string jsonStr = JsonConvert.SerializeObject(setHitScrewType);
            string url = MesUrl + "/SetHitscrews";
            string body = LightArrayMes.Instance.PostWebRequest(url, jsonStr, Encoding.UTF8);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受前盖锁附数据上传Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        #endregion

        #region Mes AA
        /// <summary>
        /// Aa前检测
        /// </summary>
        /// <param name="FrontCoverCode">前盖码</param>
        public ReturnType CheckAAworkstation(string FrontCoverCode)
        {
            string url = MesUrl + "/CheckAAworkstation?FrontCoverCode=Param";
            // Same check flow as CheckHitscrews, only the endpoint path and message text differ.
            url = url.Replace("Param", FrontCoverCode);
            string body = LightArrayMes.Instance.GetWebRequest(url);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受AA站前检测Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        /// <summary>
        /// AA完成前盖离站
        /// </summary>
        /// <param name="aADataType">AA数据</param>
        public ReturnType SetAAworkstation(AADataType aADataType)
        {
            // AADataType declares IS_OK as an int, so it serializes as a JSON number such as 1,
            // while OvenDataType sends its IS_OK as a string.
            string jsonStr = JsonConvert.SerializeObject(aADataType);
            string url = MesUrl + "/SetAAworkstation";
            string body = LightArrayMes.Instance.PostWebRequest(url, jsonStr, Encoding.UTF8);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受上传AA数据Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        #endregion

        #region Mes固化炉

        /// <summary>
        /// 固化站前检测
        /// </summary>
        /// <param name="FrontCoverCode">前盖码</param>
        public ReturnType CheckThermocuring(string FrontCoverCode)
        {
            string url = MesUrl + "/CheckThermocuring?FrontCoverCode=Param";
            // Same placeholder replacement as the other front cover checks, against the curing
            // endpoint.
            url = url.Replace("Param", FrontCoverCode);
            string body = LightArrayMes.Instance.GetWebRequest(url);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受固化站前检测Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        /// <summary>
        /// 固化炉完成前盖离站
        /// </summary>
        /// <param name="ovenDataType">固化炉数据</param>
        public ReturnType SetThermocuring(OvenDataType ovenDataType)
        {
            // OvenDataType declares IS_OK as a string, so it goes out quoted, for example "1"
            // rather than 1, and an unset value is sent as null.
            string jsonStr = JsonConvert.SerializeObject(ovenDataType);
            string url = MesUrl + "/SetThermocuring";
            string body = LightArrayMes.Instance.PostWebRequest(url, jsonStr, Encoding.UTF8);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受上传固化炉数据Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        #endregion

        #region Mes UV

        /// <summary>
        /// UV站前检测
        /// </summary>
        /// <param name="FrontCoverCode">前盖码</param>
        public ReturnType CheckUVglue(string FrontCoverCode)
        {
            string url = MesUrl + "/CheckUVglue?FrontCoverCode=Param";
            // Same placeholder replacement as the other front cover checks, against the UV glue
            // endpoint.
            url = url.Replace("Param", FrontCoverCode);
            string body = LightArrayMes.Instance.GetWebRequest(url);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受UV胶数据站前检测Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        /// <summary>
        /// UV完成前盖离站
        /// </summary>
        /// <param name="uvGlueDataType">UV胶数据</param>
        public ReturnType SetUVglue(UvGlueDataType uvGlueDataType)
        {
            // UvGlueDataType declares IS_OK as an int, so it always serializes as a number,
            // defaulting to 0 when never set.
            string jsonStr = JsonConvert.SerializeObject(uvGlueDataType);
            string url = MesUrl + "/SetUVglue";
            string body = LightArrayMes.Instance.PostWebRequest(url, jsonStr, Encoding.UTF8);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受上传UV胶数据Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        #endregion

        #region Mes 等离子清洁机

        /// <summary>
        /// 上传等离子清洁数据
        /// </summary>
        /// <param name="plasmaType">等离子清洁数据</param>
        public ReturnType SetPlasmaTest(PlasmaType plasmaType)
        {
            // PlasmaType spells its flags Is_OK and Is_flame, and Newtonsoft keeps property case,
            // so these JSON keys differ from the IS_OK sent by the other uploads.
            string jsonStr = JsonConvert.SerializeObject(plasmaType);
            string url = MesUrl + "/SetPlasmaTest";
            string body = LightArrayMes.Instance.PostWebRequest(url, jsonStr, Encoding.UTF8);
            ReturnType returnType = null;
            try
            {
                returnType = JsonConvert.DeserializeObject<ReturnType>(body);
            }
            catch
            {
                MessageBox.Show("接受上传等离子清洁数据Mes信息，反序列化失败");
                return null;
            }
            return returnType;
        }
        #endregion
    }
}
