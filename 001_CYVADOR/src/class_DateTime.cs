/*
 * Plain holder for date and time parts, each a ushort field that starts at zero.
 */
namespace CYVADOR {
public class class_DateTime
{
    public ushort Year = 0;
    public ushort Month = 0;
    public ushort DayOfWeek = 0;
    public ushort Day = 0;
    public ushort Hour = 0;
    public ushort Minute = 0;
    public ushort Second = 0;
    public ushort Millsecond = 0;
}
}
