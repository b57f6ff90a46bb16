/*
 * Request body for the unload upload, serialized to JSON as two codes.
 */
namespace MesLib
{
    public class BlankingType
    {
        public string FrontCoverCode { get; set; }//出炉前盖码
        public string LSTrayCode { get; set; }//灯珠托盘码
    }
}
