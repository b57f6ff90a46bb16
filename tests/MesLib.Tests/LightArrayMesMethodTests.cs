/*
 * Each fact gets its own fixture, which starts a server on port 18082 from MesServer.Program and
 * closes it in Dispose, so every test begins with no covers loaded. The tests call the shared
 * LightArrayMesMethod.Instance and mostly check only the state of the reply, where 0 means
 * accepted and 1 means refused. The server refuses station checks and uploads for covers it has
 * not loaded, so those tests call Load first and use their own cover code.
 */
using System;
using System.Configuration;
using System.Net;
using MesLib;
using Xunit;

namespace MesLib.Tests
{
    // Runs each job through LightArrayMesMethod against the MES stand-in on the loopback port
    // that App.config names.
    public class LightArrayMesMethodTests : IDisposable
    {
        private const string Order = "WO-2026-0042";
        private readonly LightArrayMesMethod mes = LightArrayMesMethod.Instance;
        private HttpListener server;

        public LightArrayMesMethodTests()
        {
            // The config URL must match the port given to Start, so a changed App.config fails
            // here instead of sending every call to an address nobody serves.
            Assert.Equal("http://127.0.0.1:18082", ConfigurationManager.AppSettings["MesUrl"]);
            server = MesServer.Program.Start(18082);
        }

        public void Dispose()
        {
            // Closing makes the serving thread's GetContext throw, which ends its loop, and frees
            // the port for the next test's fixture.
            server.Close();
        }

        private int Load(string cover)
        {
            // Only FrontCoverCode matters to the server: state 0 when it stores the cover, and 1
            // when the code is empty or already loaded.
            return mes.SetLoadMaterial(new FeedingType { FrontCoverCode = cover, LSTrayCode = "TRAY-1", WorkOrderNo = Order }).state;
        }

        [Fact]
        public void LoadAndUnload()
        {
            Assert.Equal(0, Load("FC-LOAD"));
            // The first load put FC-LOAD into the server's table, so loading it again gives 1.
            Assert.Equal(1, Load("FC-LOAD"));
            Assert.Equal(1, Load(""));
            var blanking = new BlankingType { FrontCoverCode = "FC-LOAD", LSTrayCode = "TRAY-1" };
            Assert.Equal(0, mes.SetLoadMaterialByblanking(blanking).state);
            // The first unload removed the cover, so the same unload now gives 1.
            Assert.Equal(1, mes.SetLoadMaterialByblanking(blanking).state);
        }

        [Fact]
        public void EmployeeLookup()
        {
            ReturnType known = mes.GetEmployee("E1001");
            Assert.Equal(0, known.state);
            // For a known code, data holds the employee's name from mes-data.json.
            Assert.Equal("Zhang Wei", known.data);
            Assert.Equal(1, mes.GetEmployee("E9999").state);
        }

        [Fact]
        public void WorkOrder()
        {
            ReturnType order = mes.GetWorkOrderInfr();
            Assert.Equal(0, order.state);
            // The work order's data is compact JSON text holding WorkOrderID and WorkOrderNo, so a
            // substring check is enough.
            Assert.Contains(Order, order.data);
        }

        [Fact]
        public void BomCheck()
        {
            // The server gives 0 only when the work order equals its own WorkOrderNo and the
            // material code is in that order's Bom list.
            Assert.Equal(0, mes.GetIsBOM("MAT-PCB-02", Order).state);
            Assert.Equal(1, mes.GetIsBOM("MAT-UNKNOWN", Order).state);
        }

        [Fact]
        public void ProductionLine()
        {
            Assert.Equal("Light array line 1", mes.GetProductionLine("L01").data);
        }

        [Fact]
        public void Equipment()
        {
            Assert.Equal("AA station 1", mes.GetEquipmentInfr("EQ-AA-01").data);
        }

        [Fact]
        public void ScrewingCheckAndUpload()
        {
            Load("FC-SCREW");
            Assert.Equal(0, mes.CheckHitscrews("FC-SCREW").state);
            Assert.Equal(0, mes.SetHitscrews(new SetHitScrewType { FrontCoverCode = "FC-SCREW", IS_OK = "1" }).state);
            // A screwing upload with IS_OK "1" leaves the cover unmarked, so the next station's
            // check still passes.
            Assert.Equal(0, mes.CheckAAworkstation("FC-SCREW").state);
        }

        [Fact]
        public void AaCheckAndUploadNgStopsLaterStations()
        {
            Load("FC-AA");
            Assert.Equal(0, mes.CheckAAworkstation("FC-AA").state);
            // The upload itself is accepted, but an IS_OK other than 1 marks the cover NG at the
            // AA station, so the later curing check gives 1.
            Assert.Equal(0, mes.SetAAworkstation(new AADataType { FrontCoverCode = "FC-AA", IS_OK = 0 }).state);
            Assert.Equal(1, mes.CheckThermocuring("FC-AA").state);
        }

        [Fact]
        public void CuringOvenCheckAndUpload()
        {
            Load("FC-OVEN");
            Assert.Equal(0, mes.CheckThermocuring("FC-OVEN").state);
            Assert.Equal(0, mes.SetThermocuring(new OvenDataType { FrontCoverCode = "FC-OVEN", IS_OK = "1" }).state);
        }

        [Fact]
        public void UvGlueCheckAndUpload()
        {
            Load("FC-UV");
            Assert.Equal(0, mes.CheckUVglue("FC-UV").state);
            Assert.Equal(0, mes.SetUVglue(new UvGlueDataType { FrontCoverCode = "FC-UV", IS_OK = 1 }).state);
        }

        [Fact]
        public void PlasmaCleaningUpload()
        {
            // Plasma uploads are keyed by BarItemCode and need no loaded cover; an empty
            // PlasmaType has no code and is refused.
            Assert.Equal(0, mes.SetPlasmaTest(new PlasmaType { BarItemCode = "MOD-1", Is_OK = "1" }).state);
            Assert.Equal(1, mes.SetPlasmaTest(new PlasmaType()).state);
        }

        [Fact]
        public void CoverNeverLoadedFailsChecksAndUploads()
        {
            // FC-NONE was never loaded, so both the check and the upload are refused.
            Assert.Equal(1, mes.CheckHitscrews("FC-NONE").state);
            Assert.Equal(1, mes.SetUVglue(new UvGlueDataType { FrontCoverCode = "FC-NONE", IS_OK = 1 }).state);
        }

        [Fact]
        public void ServerThatDoesNotAnswerGivesNull()
        {
            // With the listener closed, no answer arrives, and both a lookup and an upload return
            // null instead of a reply.
            server.Close();
            Assert.Null(mes.GetWorkOrderInfr());
            Assert.Null(mes.SetPlasmaTest(new PlasmaType { BarItemCode = "MOD-2" }));
        }
    }
}
