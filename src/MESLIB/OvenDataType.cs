namespace MesLib
{
    /// <summary>
    /// Curing oven result record sent by SetThermocuring; all values, including the result flag,
    /// are strings.
    /// </summary>
    public class OvenDataType
    {
        #region 属性
        /// <summary>
        /// 出炉前盖码
        /// </summary>
        public string FrontCoverCode { get; set; }
        /// <summary>
        /// 温度值
        /// </summary>
        public string TemperatureValue { get; set; }
        /// <summary>
        /// 固化时间
        /// </summary>
        public string CuringTime { get; set; }
        /// <summary>
        /// 过站流转记录ID
        /// </summary>
        public string ApplicationNo { get; set; }
        /// <summary>
        ///过站流转记录名称（工位名称）
        /// </summary>
        public string ApplicationName { get; set; }
        /// <summary>
        /// 工单Id
        /// </summary>
        public string WorkOrderID { get; set; }
        /// <summary>
        /// 工单号
        /// </summary>
        public string WorkOrderNo { get; set; }
        /// <summary>
        /// 固化是否OK  0=NG 1=OK
        /// </summary>
        public string IS_OK { get; set; }
        /// <summary>
        /// 操作人名称
        /// </summary>
        public string Creator { get; set; }
        /// <summary>
        /// 操作人编号 当前系统没有人员编号  传名称
        /// </summary>
        public string CreatorID { get; set; }
        /// <summary>
        /// 操作时间 yyyy-MM-dd HH:mm:ss:fff
        /// </summary>
        public string CreatorTime { get; set; }
        /// <summary>
        /// 光源托盘码
        /// </summary>
        public string LSTrayCode { get; set; }

        /// <summary>
        /// 设备Id
        /// </summary>
        public string EQUIP_ID { get; set; }
        /// <summary>
        /// 设备编码
        /// </summary>
        public string EQUIP_Code { get; set; }
        /// <summary>
        /// 设备名称
        /// </summary>
        public string EQUIP_Name { get; set; }
        /// <summary>
        /// 线体Id
        /// </summary>
        public string LineID { get; set; }
        /// <summary>
        /// 所属线体编码
        /// </summary>
        public string LineCode { get; set; }
        /// <summary>
        /// 线体名称
        /// </summary>
        public string LineName { get; set; }
        #endregion
    }
}
