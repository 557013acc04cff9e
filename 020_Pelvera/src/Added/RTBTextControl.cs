// The formula editor under the name that 027's function builder (FunctionBuilder.designer.vb) creates it by:
// ActivityViews.FormulaEditor, with its two calls under the builder's names (SetFunctionValue inserts the chosen
// function, SetCursorPosition places the caret inside the last bracket).
namespace Pelvera.DMS.Controls
{
    public class RTBTextControl : ActivityViews.FormulaEditor
    {
        public void SetFunctionValue(string functionText)
        {
            InsertFunction(functionText);
        }

        public void SetCursorPosition()
        {
            PositionCaret();
        }
    }
}
