namespace MesLib
{
    /// <summary>
    /// Result record uploaded when a front cover leaves the AA station; property names go into the
    /// JSON as written, so renaming one changes the field the server receives.
    /// </summary>
    public class AADataType
    {
        #region 属性
        //出炉前盖码
        public string FrontCoverCode { get; set; }
        ///a轴测试结果
        public string AaValues { get; set; }
        ///b轴中间值
        public string BbValues { get; set; }
        ///c轴中间值
        public string CcValues { get; set; }
        ///d轴中间值
        public string DdValues { get; set; }
        ///e轴中间值
        public string EeValues { get; set; }
        ///f轴中间值
        public string FfValues { get; set; }
        ///h轴中间值
        public string HhValues { get; set; }
        ///i轴中间值
        public string IiValues { get; set; }
        ///j轴中间值
        public string JjValues { get; set; }
        ///k轴中间值
        public string KkValues { get; set; }
        //导光管角度
        public string LightPipeAngle { get; set; }
        //UV时间
        public string UvTime { get; set; }
        //UV能量值
        public string UvEnergy { get; set; }
        //光源托盘码
        public string LSTrayCode { get; set; }
        //过站流转记录ID
        public string ApplicationNo { get; set; }
        //过站流转记录名称
        public string ApplicationName { get; set; }
        //工单ID
        public string WorkOrderID { get; set; }
        //工单号
        public string WorkOrderNo { get; set; }
        //AA测试是否OK  0=NG 1=OK
        public int IS_OK { get; set; }
        //操作人名称 
        public string Creator { get; set; }
        //操作人编号 当前系统没有人员编号  传名称
        public string CreatorID { get; set; }
        //操作时间 yyyy-MM-dd HH:mm:ss:fff
        public string CreatorTime { get; set; }
        //最后编辑人名称
        public string Modifier { get; set; }
        //最后编辑人编码  当前系统没有人员编号  传名称
        public string ModifierID { get; set; }
        //最后编辑时间  yyyy-MM-dd HH:mm:ss:fff
        public string ModifyTime { get; set; }
        //设备ID
        public string EQUIP_ID { get; set; }
        //设备编码
        public string EQUIP_Code { get; set; }
        //设备名称
        public string EQUIP_Name { get; set; }
        //线体ID
        public string LineID { get; set; }
        //线体编码
        public string LineCode { get; set; }
        //线体名称
        public string LineName { get; set; }
        #endregion
    }
}
