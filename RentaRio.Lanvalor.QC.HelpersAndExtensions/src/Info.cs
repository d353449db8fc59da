/*
 * Holds one compile-time string constant, Team, and defines nothing else.
 */
namespace RentaRio.Lanvalor.QC.HelpersAndExtensions
{
    public static class Info
    {
        public const string Team = "Alex Carter, Blake Dorsey, Casey Ellison, Dana Fuller, Eli Grant, Finley Hayward, Gale Irwin, Harper Jensen, Indy Keller";
    }
}
