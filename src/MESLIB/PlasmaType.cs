namespace MesLib
{
    /// <summary>
    /// Plasma cleaning record. Unlike the other station records, it is keyed by module code, with
    /// no front cover or tray code.
    /// </summary>
    public class PlasmaType
    {
        #region 属性
        //模组码(BarItemCode)
        public string BarItemCode { get; set; }
        //线能量值（PowerValue）
        public string PowerValue { get; set; }
        //气压值  PressureValue
        public string PressureValue { get; set; }
        // 过站流转记录ID  ApplicationNo
        public string ApplicationNo { get; set; }
        //过站流转记录名称（工位名称）
        public string ApplicationName { get; set; }
        // 是否起辉  0=否 1=是
        public string Is_flame { get; set; }
        // 是否OK 0=否 1=是 Is_OK
        public string Is_OK { get; set; }
        // 工单Id  WorkOrderId
        public string WorkOrderID { get; set; }
        // 工单号
        public string WorkOrderNo { get; set; }
        //设备Id
        public string EQUIP_ID { get; set; }
        //设备编码
        public string EQUIP_Code { get; set; }
        //设备名称
        public string EQUIP_Name { get; set; }
        //线体Id
        public string LineID { get; set; }
        //线体编码
        public string LineCode { get; set; }
        //线体名称
        public string LineName { get; set; }
        //操作人名称 
        public string Creator { get; set; }
        //操作人 编号
        public string CreatorID { get; set; }
        //操作时间 yyyy-MM-dd HH:mm:ss:fff CreatorTime
        public string CreatorTime { get; set; }
        #endregion
    }
}
