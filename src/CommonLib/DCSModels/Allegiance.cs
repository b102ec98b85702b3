/*
 * Plain data holder pairing a numeric id with a name.
 */
namespace CommonLib.DCSModels
{
    public class Allegiance
    {
        public int id { get; set; }
        public string name { get; set; }
    }
}
