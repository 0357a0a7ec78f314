/*
 * Holds the two strings a find dialog works with: the text to search for and the search target.
 * Both default to empty, and the third constructor copies them field by field from another
 * instance.
 */
namespace Draviria.MotorProgrammingUI.FindReplace
{
    public class FindDialogVO
    {
        public string SearchStirng;
        public string SearchTarget;

        public FindDialogVO()
        {
            SearchStirng = "";
            SearchTarget = "";
        }
        public FindDialogVO(string searchStirng, string searchTarget)
        {
            SearchStirng = searchStirng;
            SearchTarget = searchTarget;
        }

        public FindDialogVO(FindDialogVO inVo)
        {
            this.SearchStirng = inVo.SearchStirng;
            this.SearchTarget = inVo.SearchTarget;
        }
    }
}
