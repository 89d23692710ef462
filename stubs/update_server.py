# Stand-in for the maker's update server: serves the files under www/ on 127.0.0.1 to a client
# that reaches it as its HTTP proxy (http_proxy), whatever host the URL names.
#   python3 update_server.py [PORT]   (default 18080)
import http.server, os, sys, urllib.parse

class Handler(http.server.SimpleHTTPRequestHandler):
    def translate_path(self, path):
        return super().translate_path(urllib.parse.urlsplit(path).path)

os.chdir(os.path.join(os.path.dirname(os.path.abspath(__file__)), "www"))
http.server.HTTPServer(("127.0.0.1", int(sys.argv[1]) if len(sys.argv) > 1 else 18080), Handler).serve_forever()
