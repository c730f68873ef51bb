/*
 * Delegate types for callbacks that refresh weights, print a message or error, or set a number.
 */
using System;

namespace Zavpit
{
    public delegate void HandlerRefreshWeights();
    public delegate void dlgPrintString(string message);
    public delegate void dlgPrintError(ref Exception e);
    public delegate void dlgSetValue(int value);
}
