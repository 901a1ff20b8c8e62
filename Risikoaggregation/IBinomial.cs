/*
 * Contract for types exposing one read-only double, EintrittsWkt.
 */
namespace Risikoaggregation
{
    public interface IBinomial
    {
        double EintrittsWkt { get; }
    }

}
