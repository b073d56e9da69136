// Sends each command-line argument over the control and prints what OnReceive delivers.
using System;
using elrilia;
using elrilia.Stubs;

CommX port = new CommXStandIn(); // on Windows, with the control registered: new CommX();
port.OnReceive += DATA => Console.WriteLine("OnReceive: " + DATA);
port.OPEN();
port.SETDTR(true);
foreach (string word in args)
    port.SEND(word);
port.CLOSE();
