
/*
 * Payment kinds: Summe is -1, Unknown 0, the rest numbered from 1 upward.
 */
namespace Risikoaggregation.Data
{
    public enum ZahlungsTyp { Summe=-1,Unknown = 0, Umsatz, Material, Fremdleistung, Personal, Sonstiges,Abschreibungen,Zinsaufwand,Gemeinkosten }
}
