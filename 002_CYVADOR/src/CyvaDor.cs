/*
 * Declares two empty classes, Class1 and Class2, with no members.
 */
namespace CYVADOR
{
    class Class1
    {
    }
    class Class2
    {
    }
}
