/*
 * Names two job kinds; CREATE_ADD_OBJECT is 0, the enum's default value.
 */
namespace BelreRio
{
    public enum JobType
    {
        CREATE_ADD_OBJECT,
        LOAD_MODIFY_OBJECT
    }
}
