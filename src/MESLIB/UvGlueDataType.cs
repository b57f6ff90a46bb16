namespace MesLib
{
    /// <summary>
    /// UV glue station result record. Like AADataType, its OK flag is an int and goes out as a JSON
    /// number.
    /// </summary>
    public class UvGlueDataType
    {
        #region 属性
        //出炉前盖码
        public string FrontCoverCode { get; set; }
        //该产品的绑定模组   该产品的绑定模组
        public string BarItemCode { get; set; }
        //工单ID
        public string WorkOrderID { get; set; }
        //工单号
        public string WorkOrderNo { get; set; }
        //打胶数量
        public string GlueNumber { get; set; }
        //打胶针定位
        public string NeedleLocation { get; set; }
        //打胶针姿态
        public string NeedlePLcation { get; set; }
        //光源托盘码
        public string LSTrayCode { get; set; }
        //过站流转记录ID
        public string ApplicationNo { get; set; }
        //过站流转记录名称（工位名称）
        public string ApplicationName { get; set; }
        //操作人名称
        public string Creator { get; set; }
        //操作人编号 当前系统没有人员编号  传名称
        public string CreatorID { get; set; }
        //操作时间 yyyy-MM-dd HH:mm:ss:fff
        public string CreatorTime { get; set; }
        //UC胶测试是否OK  0=NG 1=OK
        public int IS_OK { get; set; }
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
        #endregion
    }
}
