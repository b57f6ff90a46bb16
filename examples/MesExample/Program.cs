using System;
using MesLib;

namespace MesExample
{
    // Looks up an employee, reads the work order, loads a front cover, runs the screwing
    // station's check and upload, and unloads the cover, printing each envelope.
    public class Program
    {
        private static void Print(string step, ReturnType reply)
        {
            Console.WriteLine(reply == null ? step + ": no answer" : step + ": state " + reply.state + ", " + reply.message + (reply.data == null ? "" : ", " + reply.data));
        }

        public static void Main()
        {
            LightArrayMesMethod mes = LightArrayMesMethod.Instance;
            Print("employee", mes.GetEmployee("E1001"));
            Print("work order", mes.GetWorkOrderInfr());
            Print("load", mes.SetLoadMaterial(new FeedingType { FrontCoverCode = "FC-0001", LSTrayCode = "TRAY-1", WorkOrderNo = "WO-2026-0042", Creator = "Zhang Wei", CreatorTime = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") }));
            Print("screwing check", mes.CheckHitscrews("FC-0001"));
            Print("screwing upload", mes.SetHitscrews(new SetHitScrewType { FrontCoverCode = "FC-0001", ScrewsCount = "4", Torque = "0.35", IS_OK = "1" }));
            Print("unload", mes.SetLoadMaterialByblanking(new BlankingType { FrontCoverCode = "FC-0001", LSTrayCode = "TRAY-1" }));
        }
    }
}
