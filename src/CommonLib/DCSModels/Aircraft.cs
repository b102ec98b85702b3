/*
 * Plain data holder describing an aircraft; its platform property holds an Allegiance object.
 */
namespace CommonLib.DCSModels
{
    public class Aircraft
    {
        public int id { get; set; }
        public string name { get; set; }
        public string longName { get; set; }
        public Allegiance platform { get; set; }
        public string DCSId { get; set; }
    }
}
