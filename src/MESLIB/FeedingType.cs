/*
 * Request body that SetLoadMaterial serializes with Newtonsoft defaults, so each property goes out
 * under its own name and any unset string is sent as a JSON null.
 */
namespace MesLib
{
    /// <summary>
    /// Property names are the JSON field names the endpoint receives, so renaming one changes the
    /// request without any compile error.
    /// </summary>
    public class FeedingType
    {
        #region 属性
        //出炉前盖码
        public string FrontCoverCode { get; set; }
        //胶纸准码
        public string XLBCode { get; set; }
        //贴膜准码
        public string DYBCode { get; set; }
        //灯珠托盘码
        public string LSTrayCode { get; set; }
        //工单Id
        public string WorkOrderID { get; set; }
        //工单号
        public string WorkOrderNo { get; set; }
        //设备Id
        public string EQUIP_ID { get; set; }
        //设备编码
        public string EQUIP_Code { get; set; }
        //设备名称
        public string EQUIP_Name { get; set; }
        //线体Id
        public string LineID { get; set; }
        //所属线体编码
        public string LineCode { get; set; }
        //线体名称
        public string LineName { get; set; }
        //创建人名称
        public string Creator { get; set; }
        //创建人编码  当前系统没有人员编号  传名称
        public string CreatorID { get; set; }
        //创建时间 带时分秒
        public string CreatorTime { get; set; }
        #endregion
    }
}
