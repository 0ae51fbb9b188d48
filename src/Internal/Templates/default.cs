/*
 * Declares a console entry point whose empty Main ignores its arguments and returns immediately.
 */
using System;

class Program
{
    static void Main(string[] args)
    {

    }
}
