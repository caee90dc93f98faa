// Stand-in for the desktop SDK host, which opens the page in Qt WebEngine and hands it
// qt.webChannelTransport with the object "webobj". It is not the SDK: it answers the page's
// QWebChannel (qwebchannel.js) with that one object, and keeps each method call, name and
// arguments, in window.qtHostCalls, where a test can read it.
(function () {
    var INIT = 3, INVOKE_METHOD = 6, RESPONSE = 10;
    var methods = ['jsSetFixedSize', 'jsProvisioningDataImport'];
    window.qtHostCalls = [];
    var transport = {
        send: function (text) {
            var message = JSON.parse(text);
            var answer;
            if (message.type === INIT) {
                answer = { webobj: { methods: methods.map(function (name, i) { return [name, i]; }), properties: [], signals: [], enums: {} } };
            } else if (message.type === INVOKE_METHOD) {
                window.qtHostCalls.push({ method: message.method, args: message.args });
                answer = null;
            } else {
                return;
            }
            setTimeout(function () {
                transport.onmessage({ data: JSON.stringify({ type: RESPONSE, id: message.id, data: answer }) });
            }, 0);
        }
    };
    window.qt = { webChannelTransport: transport };
})();
