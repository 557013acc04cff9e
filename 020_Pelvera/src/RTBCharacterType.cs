/*
 * Lists the kinds a character can be classed as, from None to Value.
 */
using System;

public enum RTBCharacterType
{
    None,
    SpecialChar,
    Escape,
    Comment,
    Element,
    Attribute,
    Value
}
