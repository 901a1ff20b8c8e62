namespace Risikoaggregation.Data
{
    /// <summary>
    /// Balance-sheet figures a simulation measures its results against.
    /// </summary>
    public class Bilanz
    {
        public double Eigenkapital { get; set; }
        public double Bilanzsumme { get; set; }
        public double CE { get; set; }
        public double RatingGrenze { get; set; }
    }
}
