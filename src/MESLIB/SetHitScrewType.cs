namespace MesLib
{
    /// <summary>
    /// Screwing result sent by SetHitscrews. On a rework load, FrontCoverCode holds the new cover
    /// code, not the one scanned at the press station.
    /// </summary>
    public class SetHitScrewType
    {
        #region 属性
        //压合站前盖出站码上料,返工上料传入新前盖码
        public string FrontCoverCode { get; set; }
        //该产品的绑定模组   pR的商品编码
        public string BarItemCode { get; set; }
        //打螺丝总颗数
        public string ScrewsCount { get; set; }
        // 扭力值
        public string Torque { get; set; }
        //工单Id
        public string WorkOrderID { get; set; }
        //工单号
        public string WorkOrderNo { get; set; }
        //打螺丝总圈数
        public string TurnsNumber { get; set; }
        // 过站流转记录ID
        public string ApplicationNo { get; set; }
        // 过站流转记录名称（工位名称）
        public string ApplicationName { get; set; }
        // 操作人名称
        public string Creator { get; set; }
        // 操作人编号 当前系统没有人员编号  传名称
        public string CreatorID { get; set; }
        // 操作时间 yyyy-MM-dd HH:mm:ss:fff
        public string CreatorTime { get; set; }
        // 锁螺丝是否OK  0=NG 1=OK
        public string IS_OK { get; set; }
        // 设备Id
        public string EQUIP_ID { get; set; }
        // 设备编码
        public string EQUIP_Code { get; set; }
        // 设备名称
        public string EQUIP_Name { get; set; }
        // 线体Id
        public string LineID { get; set; }
        // 所属线体编码
        public string LineCode { get; set; }
        // 线体名称
        public string LineName { get; set; }
        #endregion
    }
}
