/*
 * Plain data holder whose allegiance is kept as a bare int id.
 */
namespace CommonLib.DCSModels
{
    public class Character
    {
        public int id { get; set; }
        public int allegianceId { get; set; }
        public string name { get; set; }
    }
}
